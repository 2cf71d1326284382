' A stand-in for Windows' file security store, used where Mono has none (Mono throws
' PlatformNotSupportedException from FileInfo.GetAccessControl and File.SetAccessControl off
' Windows). It is compiled in only off Windows, and Form1 resolves these names before its Imports.
' A file's descriptor is kept as SDDL text in "<file>.acl" beside it; a file with none starts from
' its Unix mode. FileSecurity and its rules are Mono's own.
Imports System.Security.AccessControl
Imports Mono.Unix

Friend Class FileInfo
    Private ReadOnly fileName As String

    Public Sub New(fileName As String)
        Me.fileName = fileName
    End Sub

    Public Function GetAccessControl() As FileSecurity
        Dim fSecurity As New FileSecurity()
        If Global.System.IO.File.Exists(fileName & ".acl") Then
            fSecurity.SetSecurityDescriptorSddlForm(Global.System.IO.File.ReadAllText(fileName & ".acl"))
            Return fSecurity
        End If
        Dim mode As FileAccessPermissions = New UnixFileInfo(fileName).FileAccessPermissions
        AddModeRule(fSecurity, "CREATOR OWNER", mode, FileAccessPermissions.UserRead, FileAccessPermissions.UserWrite, FileAccessPermissions.UserExecute)
        AddModeRule(fSecurity, "CREATOR GROUP", mode, FileAccessPermissions.GroupRead, FileAccessPermissions.GroupWrite, FileAccessPermissions.GroupExecute)
        AddModeRule(fSecurity, "Everyone", mode, FileAccessPermissions.OtherRead, FileAccessPermissions.OtherWrite, FileAccessPermissions.OtherExecute)
        Return fSecurity
    End Function

    ' One allow rule for a class of the mode: r is Read, w is Write and x is ExecuteFile.
    Private Shared Sub AddModeRule(fSecurity As FileSecurity, account As String, mode As FileAccessPermissions,
                                   r As FileAccessPermissions, w As FileAccessPermissions, x As FileAccessPermissions)
        Dim rights As FileSystemRights = 0
        If (mode And r) = r Then rights = rights Or FileSystemRights.Read
        If (mode And w) = w Then rights = rights Or FileSystemRights.Write
        If (mode And x) = x Then rights = rights Or FileSystemRights.ExecuteFile
        If rights <> 0 Then fSecurity.AddAccessRule(New FileSystemAccessRule(account, rights, AccessControlType.Allow))
    End Sub
End Class

Namespace IO
    Friend Class File
        Public Shared Sub SetAccessControl(path As String, fileSecurity As FileSecurity)
            Global.System.IO.File.WriteAllText(path & ".acl", fileSecurity.GetSecurityDescriptorSddlForm(AccessControlSections.Access))
        End Sub
    End Class
End Namespace
