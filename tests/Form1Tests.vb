Imports NUnit.Framework

<TestFixture>
Public Class Form1Tests
    Private form As Form1
    Private path As String

    <SetUp>
    Public Sub OpenWindowAndFile()
        path = System.IO.Path.GetTempFileName()
        Process.Start("chmod", "640 " & path).WaitForExit()
        form = New Form1()
        form.Show()
    End Sub

    <TearDown>
    Public Sub CloseWindowAndFile()
        form.Dispose()
        System.IO.File.Delete(path)
        System.IO.File.Delete(path & ".acl")
    End Sub

    ' Presses Browse for file and answers the open dialog as a user would: types the path, presses Open.
    Private Sub Browse()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    Dim fileName As Control = Find(dialog, Function(c) TypeOf c Is ComboBox AndAlso c.Text = form.OpenFileDialog1.FileName)
                    If dialog IsNot form AndAlso fileName IsNot Nothing Then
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
        CollectionAssert.AreEqual({"CREATOR OWNER", "CREATOR GROUP"}, form.lstUsers.Items)
    End Sub

    <Test>
    Public Sub SelectingAnAccountShowsItsRightsChecked()
        Browse()
        form.lstUsers.SelectedIndex = 0
        CollectionAssert.AreEquivalent({"List Directory Contents", "Read", "Read Permissions", "Read Attributes",
            "Write", "Write Attributes", "Write Data", "Create Files"}, form.lstAllowPermissions.CheckedItems)
        CollectionAssert.IsEmpty(form.lstDenyPermissions.Items)
    End Sub

    <Test>
    Public Sub SetPermissionsWritesTheAddedDenyRule()
        Browse()
        form.lstUsers.SelectedIndex = 0
        form.cboPermissionList.SelectedItem = "Write"
        form.cboACLType.SelectedItem = "Deny"
        form.BtnAdd.PerformClick()
        Assert.IsTrue(form.SetPermissions())
        form.lstUsers.SelectedIndex = 1
        form.lstUsers.SelectedIndex = 0
        CollectionAssert.Contains(form.lstDenyPermissions.CheckedItems, "Write")
    End Sub
End Class
