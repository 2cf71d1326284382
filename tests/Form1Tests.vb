Imports NUnit.Framework

''' <summary>
''' Drives Form1 through its controls to check how it lists a file's accounts with their allow and
''' deny rights, edits them and saves them. Each test gets a fresh temp file with mode 640 and a
''' shown form. Browse must run before an account can be selected. Tests then pick an account, add
''' labels with Add and read the checked list boxes, and saved rights land in a descriptor file
''' beside the temp file.
''' </summary>
<TestFixture>
Public Class Form1Tests
    Private form As Form1
    Private path As String

    <SetUp>
    Public Sub OpenWindowAndFile()
        path = System.IO.Path.GetTempFileName()
        ' Mode 640 gives the owner read and write, the group read and others nothing, so two
        ' accounts are expected.
        Process.Start("chmod", "640 " & path).WaitForExit()
        form = New Form1()
        form.Show()
    End Sub

    <TearDown>
    Public Sub CloseWindowAndFile()
        form.Dispose()
        System.IO.File.Delete(path)
        ' Deleting a missing file does not throw, so teardown holds for tests that never saved.
        System.IO.File.Delete(path & ".acl")
    End Sub

    ' Presses Browse for file and answers the open dialog as a user would: types the path, presses Open.
    Private Sub Browse()
        ' BtnBrowse's click does not return until the dialog closes, so a timer started beforehand
        ' answers it, ticking on the UI thread while the dialog pumps messages.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    ' The dialog's file-name box is recognised by already showing the name in
                    ' OpenFileDialog1.FileName, and the main form is skipped.
                    Dim fileName As Control = Find(dialog, Function(c) TypeOf c Is ComboBox AndAlso c.Text = System.IO.Path.GetFileName(form.OpenFileDialog1.FileName))
                    If dialog IsNot form AndAlso fileName IsNot Nothing Then
                        ' Stopping first keeps a later tick from answering twice.
                        timer.Stop()
                        fileName.Text = path
                        DirectCast(Find(dialog, Function(c) TypeOf c Is Button AndAlso c.Text = "Open"), Button).PerformClick()
                        Return
                    End If
                Next
            End Sub
        timer.Start()
        form.BtnBrowse.PerformClick()
        timer.Dispose()
    End Sub

    ''' <summary>
    ''' Depth-first search through nested controls, returning the first match or Nothing.
    ''' </summary>
    Private Shared Function Find(parent As Control, match As Func(Of Control, Boolean)) As Control
        For Each c As Control In parent.Controls
            If match(c) Then Return c
            Dim inner As Control = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    <Test>
    Public Sub StartFillsThePermissionAndAclTypeChoices()
        CollectionAssert.AreEqual({"Write", "Read", "List Directory Contents", "Create Files", "Change Permissions",
            "Full Control", "Read Attributes", "Read Permissions", "Read extended Attributes", "Transverse Folder"},
            form.cboPermissionList.Items)
        CollectionAssert.AreEqual({"Allow", "Deny"}, form.cboACLType.Items)
    End Sub

    <Test>
    Public Sub BrowseListsTheAccountsOfTheFile()
        Browse()
        form.lstUsers.SelectedIndex = 0
        Add("Full Control", "Deny")
        ' Browsing again reloads the file, so the unsaved deny is lost and no account is selected.
        Browse()
        CollectionAssert.AreEqual({"CREATOR OWNER", "CREATOR GROUP"}, form.lstUsers.Items)
        CollectionAssert.IsEmpty(form.lstAllowPermissions.Items)
        form.SetPermissions()
        FileAssert.DoesNotExist(path & ".acl")
    End Sub

    <Test>
    Public Sub SelectingAnAccountShowsItsRightsChecked()
        Browse()
        form.lstUsers.SelectedIndex = 0
        ' The owner's read and write rights appear expanded into these eight labels.
        CollectionAssert.AreEquivalent({"List Directory Contents", "Read", "Read Permissions", "Read Attributes",
            "Write", "Write Attributes", "Write Data", "Create Files"}, form.lstAllowPermissions.CheckedItems)
        CollectionAssert.IsEmpty(form.lstDenyPermissions.Items)
    End Sub

    Private Sub Add(label As String, aclType As String)
        form.cboPermissionList.SelectedItem = label
        form.cboACLType.SelectedItem = aclType
        form.BtnAdd.PerformClick()
    End Sub

    <Test>
    Public Sub AddPermissionsPutsALabelCheckedInTheChosenBoxOnce()
        Browse()
        form.lstUsers.SelectedIndex = 0
        Add("Full Control", "Allow")
        Add("Full Control", "Allow")
        ' Without an ACL type nothing is added, so the count stays at eight labels plus Full
        ' Control once.
        Add("Change Permissions", Nothing)
        Assert.AreEqual(9, form.lstAllowPermissions.Items.Count)
        CollectionAssert.Contains(form.lstAllowPermissions.CheckedItems, "Full Control")
        Add("Full Control", "Deny")
        CollectionAssert.AreEqual({"Full Control"}, form.lstDenyPermissions.CheckedItems)
    End Sub

    <Test>
    Public Sub RemovePermissionsTakesEveryUncheckedEntryFromBothBoxes()
        Browse()
        form.lstUsers.SelectedIndex = 0
        Add("Write", "Deny")
        Add("Read", "Deny")
        Add("Full Control", "Deny")
        ' The deny box holds Write, Read and Full Control in that order. Unchecking three of eight
        ' allow entries and the first two denies leaves five and Full Control.
        For item As Integer = 0 To 2
            form.lstAllowPermissions.SetItemChecked(item, False)
        Next
        form.lstDenyPermissions.SetItemChecked(0, False)
        form.lstDenyPermissions.SetItemChecked(1, False)
        form.BtnRemovePermissions.PerformClick()
        Assert.AreEqual(5, form.lstAllowPermissions.Items.Count)
        Assert.AreEqual(5, form.lstAllowPermissions.CheckedItems.Count)
        CollectionAssert.AreEqual({"Full Control"}, form.lstDenyPermissions.Items)
    End Sub

    <Test>
    Public Sub SetPermissionsWritesTheLabelsOfTheSelectedAccountOnly()
        ' With no file browsed, SetPermissions reports False.
        Assert.IsFalse(form.SetPermissions())
        Browse()
        form.lstUsers.SelectedIndex = 0
        Add("Full Control", "Allow")
        form.lstUsers.SelectedIndex = 1
        Add("Read Permissions", "Deny")
        Add("Transverse Folder", "Deny")
        Assert.IsTrue(form.SetPermissions())
        ' Selecting index 0 first makes reselecting index 1 a real change, so its rights reload
        ' from what was saved.
        form.lstUsers.SelectedIndex = 0
        form.lstUsers.SelectedIndex = 1
        CollectionAssert.AreEquivalent({"Read Permissions", "Transverse Folder"}, form.lstDenyPermissions.CheckedItems)
        CollectionAssert.DoesNotContain(form.lstAllowPermissions.Items, "Full Control")
    End Sub
End Class
