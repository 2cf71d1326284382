' Reads the access rules of a chosen file, shows the rights each account holds as labels in two
' checked list boxes (one for allow, one for deny), and writes new allow or deny rules back to the
' file. Browsing stores the path and lists the accounts. Picking an account re-reads the rules and
' decodes their rights masks into labels. The checked labels are mirrored into two string lists,
' which SetPermissions turns back into rules. The fields filename and user and the two lists are
' the state these handlers share, so a file and then an account must be chosen before adding or
' setting rights writes anything.
Imports System.IO
Imports System.Security.AccessControl

Public Class Form1
    ''' <summary>
    ''' Full path from the last accepted file dialog. It is Nothing until then, which the checks
    ''' against "" treat as no file, since VB string comparison counts Nothing as empty.
    ''' </summary>
    Dim filename As String
    ''' <summary>
    ''' Labels of the entries checked in lstAllowPermissions, in box order. SetPermissions writes
    ''' one Allow rule per label, so this list, not the box, decides what reaches the file.
    ''' </summary>
    Dim AllowPermissions As New List(Of String)
    ''' <summary>
    ''' Labels of the entries checked in lstDenyPermissions, each of which SetPermissions turns into
    ''' one Deny rule.
    ''' </summary>
    Dim DenyPermissions As New List(Of String)
    ''' <summary>
    ''' Account name last picked in lstUsers, as the text of a rule's identity. SetPermissions
    ''' passes it as the identity of every rule it writes.
    ''' </summary>
    Dim user As String


    ''' <summary>
    ''' Fills the two combo boxes used by BtnAdd. Each permission label here equals a Case text in
    ''' SetPermissions, which turns it back into a FileSystemRights value, so a label reworded here
    ''' but not there would be added to a box and then write no rule. Modify and Read And Execute
    ''' are not offered here; they reach the boxes only through the decoding in
    ''' lstUsers_SelectedIndexChanged.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The texts "Allow" and "Deny" are compared literally in BtnAdd_Click to choose the target
        ' box.
        cboACLType.Items.Add("Allow")
        cboACLType.Items.Add("Deny")

        cboPermissionList.Items.Add("Write")
        cboPermissionList.Items.Add("Read")
        cboPermissionList.Items.Add("List Directory Contents")
        cboPermissionList.Items.Add("Create Files")
        cboPermissionList.Items.Add("Change Permissions")
        cboPermissionList.Items.Add("Full Control")
        cboPermissionList.Items.Add("Read Attributes")
        cboPermissionList.Items.Add("Read Permissions")
        cboPermissionList.Items.Add("Read extended Attributes")
        cboPermissionList.Items.Add("Transverse Folder")

    End Sub

    ''' <summary>
    ''' Lets the user pick one file, remembers its path for the other handlers and fills lstUsers
    ''' from the file's current rules; nothing here writes to the file.
    ''' </summary>
    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        OpenFileDialog1.Title = "Get access control for file"
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.InitialDirectory = "C:\Users\Lanralor\Desktop"
        ' Cancelling the dialog changes nothing: the earlier path, account list and permission
        ' boxes all stay.
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Kept for lstUsers_SelectedIndexChanged and SetPermissions, which each open the file
            ' again by this path.
            filename = OpenFileDialog1.FileName
            Dim fInfo As New FileInfo(OpenFileDialog1.FileName)
            ' Reads the file's current security descriptor; if it cannot be read, the exception
            ' leaves this handler unhandled.
            Dim fSecurity As FileSecurity = fInfo.GetAccessControl

            Dim t As Type = Type.GetType("System.Security.Principal.NTAccount")
            ' The two True arguments take both explicit and inherited rules. Passing NTAccount
            ' returns identities as account names rather than SIDs, so they can be shown and
            ' compared as text. An account with several rules is listed once per rule. Only the file
            ' just chosen is shown: no account of an earlier file, or its labels, stays to be set.
            lstUsers.Items.Clear()
            lstAllowPermissions.Items.Clear()
            lstDenyPermissions.Items.Clear()
            AllowPermissions.Clear()
            DenyPermissions.Clear()
            For Each a As FileSystemAccessRule In fSecurity.GetAccessRules(True, True, t)
                ' IdentityReference.Value is the account name text that
                ' lstUsers_SelectedIndexChanged later compares against each rule's identity.
                lstUsers.Items.Add(a.IdentityReference.Value)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shows the rights of the selected account. Every rule on the file whose identity text equals
    ''' the selection is decoded into labels, with Allow rules going to lstAllowPermissions and Deny
    ''' rules to lstDenyPermissions, each added already checked. Labels are appended per rule and
    ''' per matching flag without any duplicate check, so two rules for one account can list a label
    ''' twice.
    ''' </summary>
    Private Sub lstUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstUsers.SelectedIndexChanged
        user = ""
        ' Kept in user so that SetPermissions writes its rules for this same account.
        user = lstUsers.SelectedItem.ToString
        ' The rules are read from disk again rather than reused from BtnBrowse_Click, so after
        ' SetPermissions, reselecting the account shows what was written.
        Dim fInfo As New FileInfo(filename)
        Dim fSecurity As FileSecurity = fInfo.GetAccessControl
        Dim t As Type = Type.GetType("System.Security.Principal.NTAccount")
        ' Cleared first so the boxes hold only the newly selected account's labels.
        lstAllowPermissions.Items.Clear()
        lstDenyPermissions.Items.Clear()
        For Each a As FileSystemAccessRule In fSecurity.GetAccessRules(True, True, t)
            ' Compared as text with the same Value strings BtnBrowse_Click put in lstUsers, so
            ' while the file's rules are unchanged the selected entry matches at least the rule it
            ' came from.
            If a.IdentityReference.Value = lstUsers.SelectedItem.ToString Then

                Dim accessType As String = "" ' allow or deny
                ' Any type other than Deny counts as Allow here, so each rule's labels go to
                ' exactly one of the two boxes.
                If a.AccessControlType.Equals(AccessControlType.Deny) Then
                    accessType = "Deny"
                Else
                    accessType = "Allow"
                End If
                Dim accessRight As String = "" ' permission mask

                ' Each test below keeps a label only when every bit of the flag is in the rule's
                ' mask. A Read mask is ReadData, ReadExtendedAttributes, ReadAttributes and
                ' ReadPermissions, so it shows List Directory Contents, Read, Read Permissions and
                ' Read Attributes. Full Control fails, and Read And Execute fails too, lacking
                ' ExecuteFile. A FullControl mask holds every flag tested, so it passes all
                ' thirteen tests.
                If (a.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl Then
                    accessRight = "Full Control"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        ' Count - 1 is the index of the entry just added, so each decoded label
                        ' starts checked and is picked up when the lists are rebuilt at the end.
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)

                    End If

                End If
                ' A Modify mask holds every flag tested below except ChangePermissions, so a
                ' Modify rule lists eleven labels, with Full Control and Change Permissions the
                ' two missing.
                If (a.FileSystemRights And FileSystemRights.Modify) = FileSystemRights.Modify Then
                    accessRight = "Modify"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)

                    End If

                End If

                ' Read And Execute is Read plus ExecuteFile, so a rule with this label also shows
                ' Read, List Directory Contents, Read Permissions, Read Attributes and Transverse
                ' Folder.
                If (a.FileSystemRights And FileSystemRights.ReadAndExecute) = FileSystemRights.ReadAndExecute Then
                    accessRight = "Read And Execute"

                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                ' Tests ReadData alone, the same bit SetPermissions writes for the List Directory
                ' Contents label, so that label shows again once written.
                If (a.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                    accessRight = "List Directory Contents"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                If (a.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read Then
                    accessRight = "Read"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                If (a.FileSystemRights And FileSystemRights.ReadPermissions) = FileSystemRights.ReadPermissions Then
                    accessRight = "Read Permissions"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                ' Write covers WriteData, AppendData, WriteExtendedAttributes and WriteAttributes,
                ' so a Write rule also shows the Write Attributes, Write Data and Create Files
                ' labels.
                If (a.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                    accessRight = "Write"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                If (a.FileSystemRights And FileSystemRights.WriteAttributes) = FileSystemRights.WriteAttributes Then
                    accessRight = "Write Attributes"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If


                If (a.FileSystemRights And FileSystemRights.WriteData) = FileSystemRights.WriteData Then
                    accessRight = "Write Data"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If


                ' ExecuteFile is the bit behind the Transverse Folder label, the same mapping
                ' SetPermissions uses.
                If (a.FileSystemRights And FileSystemRights.ExecuteFile) = FileSystemRights.ExecuteFile Then
                    accessRight = "Transverse Folder"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                If (a.FileSystemRights And FileSystemRights.ReadAttributes) = FileSystemRights.ReadAttributes Then
                    accessRight = "Read Attributes"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If


                ' ChangePermissions is in FullControl but not in Modify, so this label tells those
                ' two masks apart.
                If (a.FileSystemRights And FileSystemRights.ChangePermissions) = FileSystemRights.ChangePermissions Then
                    accessRight = "Change Permissions"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

                ' Tests the same WriteData bit as the Write Data check above, so any rule with
                ' that bit shows both labels; SetPermissions maps Create Files back to WriteData.
                If (a.FileSystemRights And FileSystemRights.WriteData) = FileSystemRights.WriteData Then
                    accessRight = "Create Files"
                    If accessType = "Allow" And accessRight <> "" Then
                        lstAllowPermissions.Items.Add(accessRight)
                        lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                    End If
                    If accessType = "Deny" And accessRight <> "" Then
                        lstDenyPermissions.Items.Add(accessRight)
                        lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                    End If

                End If

            End If
        Next
        ' SetPermissions writes these lists, so they are rebuilt from the boxes just refilled.
        lstAllowPermissions_SelectedIndexChanged(sender, e)
        lstDenyPermissions_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Rebuilds AllowPermissions from scratch from the box's checked entries in box order, so
    ''' whatever it held before, it matches the checked set at the moment this runs.
    ''' </summary>
    Private Sub lstAllowPermissions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAllowPermissions.SelectedIndexChanged
        AllowPermissions.Clear()
        For a As Integer = 0 To lstAllowPermissions.CheckedItems.Count - 1
            AllowPermissions.Add(lstAllowPermissions.CheckedItems(a).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Keeps DenyPermissions in step with the checked entries of lstDenyPermissions in the same
    ''' way.
    ''' </summary>
    Private Sub lstDenyPermissions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDenyPermissions.SelectedIndexChanged
        DenyPermissions.Clear()
        For a As Integer = 0 To lstDenyPermissions.CheckedItems.Count - 1
            DenyPermissions.Add(lstDenyPermissions.CheckedItems(a).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Adds the label chosen in cboPermissionList to the allow or deny box, according to
    ''' cboACLType. It also appends the label to the matching list, so SetPermissions picks it up
    ''' without waiting for a selection change. With no type chosen, neither branch matches and
    ''' nothing happens.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        If cboACLType.SelectedItem = "Allow" Then
            ' Runs only with a label chosen, the label not yet in the box, a file chosen and an
            ' account selected; the IndexOf test keeps this button from adding a label twice.
            If cboPermissionList.SelectedItem IsNot Nothing AndAlso lstAllowPermissions.Items.IndexOf(cboPermissionList.SelectedItem) = -1 And filename <> "" And lstUsers.SelectedIndex <> -1 Then
                lstAllowPermissions.Items.Add(cboPermissionList.SelectedItem.ToString)
                lstAllowPermissions.SetItemChecked(lstAllowPermissions.Items.Count - 1, True)
                ' Reads back the entry just added, whose text equals the chosen label. It was
                ' added checked, so appending keeps the list equal to the box's checked entries.
                AllowPermissions.Add(lstAllowPermissions.Items.Item(lstAllowPermissions.Items.IndexOf(cboPermissionList.SelectedItem.ToString)))
            End If

        ElseIf cboACLType.SelectedItem = "Deny" Then
            ' Same conditions as the Allow branch, checked against the deny box.
            If cboPermissionList.SelectedItem IsNot Nothing AndAlso lstDenyPermissions.Items.IndexOf(cboPermissionList.SelectedItem) = -1 And filename <> "" And lstUsers.SelectedIndex <> -1 Then
                lstDenyPermissions.Items.Add(cboPermissionList.SelectedItem.ToString)
                lstDenyPermissions.SetItemChecked(lstDenyPermissions.Items.Count - 1, True)
                DenyPermissions.Add(lstDenyPermissions.Items.Item(lstDenyPermissions.Items.IndexOf(cboPermissionList.SelectedItem.ToString)))

            End If

        End If
    End Sub

    ''' <summary>
    ''' Drops every unchecked entry from both boxes; checked ones stay, so the set AllowPermissions
    ''' and DenyPermissions are built from is unchanged. Nothing on the file changes here; the file
    ''' is written only by SetPermissions.
    ''' </summary>
    Private Sub BtnRemovePermissions_Click(sender As Object, e As EventArgs) Handles BtnRemovePermissions.Click

        Dim lastItem As Integer = lstAllowPermissions.Items.Count - 1
        If lastItem <> -1 Then ' check that the list box isn't empty
            ' Walked from the last entry down, so a RemoveAt never moves an entry still to be looked at.
            For item As Integer = lastItem To 0 Step -1
                If lstAllowPermissions.GetItemCheckState(item) = CheckState.Unchecked Then ' if the item isn't checked then remove it from the box.
                    lstAllowPermissions.Items.RemoveAt(item)

                End If

            Next
        End If

        ' The deny box gets the same backward pass.
        lastItem = lstDenyPermissions.Items.Count - 1
        If lastItem <> -1 Then ' check that the list box isn't empty
            For item As Integer = lastItem To 0 Step -1
                If lstDenyPermissions.GetItemCheckState(item) = CheckState.Unchecked Then ' if the item isn't checked then remove it from the box.
                    lstDenyPermissions.Items.RemoveAt(item)

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' The message shows only on a True result. False means no file was chosen and the click does
    ''' nothing visible, while an exception from writing leaves this handler unhandled.
    ''' </summary>
    Private Sub BtnSetPermissions_Click(sender As Object, e As EventArgs) Handles BtnSetPermissions.Click
        If SetPermissions() = True Then
            MsgBox("done!")
        End If
    End Sub


    ''' <summary>
    ''' Writes one rule per label in AllowPermissions and then DenyPermissions for the selected
    ''' account. Rules are only added, never removed, so rights already on the file stay in place
    ''' and unchecking a label takes nothing away. It returns False, writing nothing, while no file
    ''' has been chosen, and True otherwise; a failure comes out as an exception instead.
    ''' </summary>
    Public Function SetPermissions() As Boolean
        ' Also true while filename is still Nothing, because VB string comparison treats Nothing
        ' as "".
        If filename = "" Then Return False

        Dim fInfo As New FileInfo(filename)
        ' One security object is read here and every rule below is added to it, so each
        ' SetAccessControl call writes everything added so far. With AllowPermissions holding Read
        ' and Write, the first write carries the Read rule and the second carries both Read and
        ' Write.
        Dim fSecurity As FileSecurity = fInfo.GetAccessControl
        Dim accessRule As FileSystemAccessRule
        Dim t As Type = Type.GetType("System.Security.Principal.NTAccount")

        If AllowPermissions.Count > 0 Then
            For a As Integer = 0 To AllowPermissions.Count - 1
                ' A label must equal one of the Case texts to produce a rule; with no Case Else, a
                ' label that matches none is passed over and writes nothing.
                Select Case AllowPermissions.Item(a)
                    Case "Read"
                        ' The identity of each rule is user, the name picked in lstUsers, given as
                        ' a string; this constructor sets no inheritance or propagation flags.
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Read, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Write"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Write, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "List Directory Contents"
                        ' List Directory Contents and Create Files write ReadData and WriteData,
                        ' the same bits lstUsers_SelectedIndexChanged tests for those labels, so a
                        ' written label shows again after reselecting the account.
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadData, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Create Files"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.WriteData, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read And Execute"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadAndExecute, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Transverse Folder"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ExecuteFile, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Full Control"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.FullControl, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read Attributes"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadAttributes, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read Permissions"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadPermissions, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read extended Attributes"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadExtendedAttributes, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Modify"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Modify, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Append Data"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.AppendData, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Change Permissions"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ChangePermissions, AccessControlType.Allow)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                End Select
                accessRule = Nothing
            Next
        End If
        accessRule = Nothing
        ' The deny pass adds to the same fSecurity, so its writes also carry every Allow rule
        ' added above.
        If DenyPermissions.Count > 0 Then
            For a As Integer = 0 To DenyPermissions.Count - 1
                Select Case DenyPermissions.Item(a)
                    Case "Read"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Read, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Write"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Write, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "List Directory Contents"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadData, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Create Files"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.WriteData, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read And Execute"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadAndExecute, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Transverse Folder"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ExecuteFile, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Full Control"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.FullControl, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read Attributes"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadAttributes, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read Permissions"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadPermissions, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Read extended Attributes"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ReadExtendedAttributes, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Modify"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.Modify, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Append Data"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.AppendData, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                    Case "Change Permissions"
                        accessRule = New FileSystemAccessRule(user, FileSystemRights.ChangePermissions, AccessControlType.Deny)
                        fSecurity.AddAccessRule(accessRule)
                        IO.File.SetAccessControl(filename, fSecurity)
                End Select
                accessRule = Nothing
            Next
        End If
        ' Also reached when both lists are empty; then nothing was written, but the caller still
        ' gets True and shows its message.
        Return True


    End Function
End Class
