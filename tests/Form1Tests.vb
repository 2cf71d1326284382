Imports NUnit.Framework

<TestFixture>
Public Class Form1Tests
    <Test>
    Public Sub StartFillsThePermissionAndAclTypeChoices()
        Using form As New Form1()
            form.Show()
            CollectionAssert.AreEqual({"Write", "Read", "List Directory Contents", "Create Files", "Change Permissions",
                "Full Control", "Read Attributes", "Read Permissions", "Read extended Attributes", "Transverse Folder"},
                form.cboPermissionList.Items)
            CollectionAssert.AreEqual({"Allow", "Deny"}, form.cboACLType.Items)
        End Using
    End Sub
End Class
