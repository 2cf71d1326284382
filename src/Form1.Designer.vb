<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnBrowse = New System.Windows.Forms.Button()
        Me.lstAllowPermissions = New System.Windows.Forms.CheckedListBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lstUsers = New System.Windows.Forms.ListBox()
        Me.lstDenyPermissions = New System.Windows.Forms.CheckedListBox()
        Me.BtnSetPermissions = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.cboACLType = New System.Windows.Forms.ComboBox()
        Me.cboPermissionList = New System.Windows.Forms.ComboBox()
        Me.BtnRemovePermissions = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnBrowse
        '
        Me.BtnBrowse.Location = New System.Drawing.Point(665, 227)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(186, 23)
        Me.BtnBrowse.TabIndex = 0
        Me.BtnBrowse.Text = "Browse for file"
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'lstAllowPermissions
        '
        Me.lstAllowPermissions.FormattingEnabled = True
        Me.lstAllowPermissions.Location = New System.Drawing.Point(12, 65)
        Me.lstAllowPermissions.Name = "lstAllowPermissions"
        Me.lstAllowPermissions.Size = New System.Drawing.Size(334, 139)
        Me.lstAllowPermissions.TabIndex = 2
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(188, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(314, 13)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "Permissions to assign to file (check to Allow or Uncheck to deny):"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lstUsers
        '
        Me.lstUsers.FormattingEnabled = True
        Me.lstUsers.Location = New System.Drawing.Point(665, 44)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(186, 160)
        Me.lstUsers.TabIndex = 4
        '
        'lstDenyPermissions
        '
        Me.lstDenyPermissions.FormattingEnabled = True
        Me.lstDenyPermissions.Location = New System.Drawing.Point(352, 65)
        Me.lstDenyPermissions.Name = "lstDenyPermissions"
        Me.lstDenyPermissions.Size = New System.Drawing.Size(307, 139)
        Me.lstDenyPermissions.TabIndex = 5
        '
        'BtnSetPermissions
        '
        Me.BtnSetPermissions.Location = New System.Drawing.Point(536, 227)
        Me.BtnSetPermissions.Name = "BtnSetPermissions"
        Me.BtnSetPermissions.Size = New System.Drawing.Size(123, 23)
        Me.BtnSetPermissions.TabIndex = 7
        Me.BtnSetPermissions.Text = "Set permissions"
        Me.BtnSetPermissions.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Allow Permissions"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(462, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Deny Permissions"
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(298, 227)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(93, 23)
        Me.BtnAdd.TabIndex = 10
        Me.BtnAdd.Text = "Add Permissions"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'cboACLType
        '
        Me.cboACLType.FormattingEnabled = True
        Me.cboACLType.Location = New System.Drawing.Point(157, 227)
        Me.cboACLType.Name = "cboACLType"
        Me.cboACLType.Size = New System.Drawing.Size(121, 21)
        Me.cboACLType.TabIndex = 11
        '
        'cboPermissionList
        '
        Me.cboPermissionList.FormattingEnabled = True
        Me.cboPermissionList.Location = New System.Drawing.Point(12, 227)
        Me.cboPermissionList.Name = "cboPermissionList"
        Me.cboPermissionList.Size = New System.Drawing.Size(139, 21)
        Me.cboPermissionList.TabIndex = 12
        '
        'BtnRemovePermissions
        '
        Me.BtnRemovePermissions.Location = New System.Drawing.Point(397, 227)
        Me.BtnRemovePermissions.Name = "BtnRemovePermissions"
        Me.BtnRemovePermissions.Size = New System.Drawing.Size(133, 23)
        Me.BtnRemovePermissions.TabIndex = 13
        Me.BtnRemovePermissions.Text = "Remove Permissions"
        Me.BtnRemovePermissions.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(863, 262)
        Me.Controls.Add(Me.BtnRemovePermissions)
        Me.Controls.Add(Me.cboPermissionList)
        Me.Controls.Add(Me.cboACLType)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnSetPermissions)
        Me.Controls.Add(Me.lstDenyPermissions)
        Me.Controls.Add(Me.lstUsers)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lstAllowPermissions)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Name = "Form1"
        Me.Text = "Visual Basic Permissions Example"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents lstAllowPermissions As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lstUsers As System.Windows.Forms.ListBox
    Friend WithEvents lstDenyPermissions As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnSetPermissions As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents cboACLType As System.Windows.Forms.ComboBox
    Friend WithEvents cboPermissionList As System.Windows.Forms.ComboBox
    Friend WithEvents BtnRemovePermissions As System.Windows.Forms.Button

End Class
