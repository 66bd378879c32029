Partial Class MGPreferencesDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    Friend WithEvents FieldMGPassword As System.Windows.Forms.TextBox
    Friend WithEvents FieldMGLogin As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CancelButton2 As System.Windows.Forms.Button
    Friend WithEvents OKButton2 As System.Windows.Forms.Button
    Friend WithEvents ServerPrefsButton As System.Windows.Forms.Button
    Friend WithEvents FieldMGVersionInfo As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TestLoginButton As System.Windows.Forms.Button
    Friend WithEvents SendDebugButton As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LeaveInDraftsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SendViaMGServer As System.Windows.Forms.RadioButton
    Friend WithEvents SendViaOutlookServer As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MGPreferencesDialog))
        Me.TestLoginButton = New System.Windows.Forms.Button
        Me.FieldMGPassword = New System.Windows.Forms.TextBox
        Me.FieldMGLogin = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CancelButton2 = New System.Windows.Forms.Button
        Me.OKButton2 = New System.Windows.Forms.Button
        Me.ServerPrefsButton = New System.Windows.Forms.Button
        Me.FieldMGVersionInfo = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.SendDebugButton = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LeaveInDraftsCheckBox = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SendViaMGServer = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.SendViaOutlookServer = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TestLoginButton
        '
        Me.TestLoginButton.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TestLoginButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TestLoginButton.Location = New System.Drawing.Point(240, 302)
        Me.TestLoginButton.Name = "TestLoginButton"
        Me.TestLoginButton.Size = New System.Drawing.Size(72, 22)
        Me.TestLoginButton.TabIndex = 23
        Me.TestLoginButton.Text = "Test Login"
        '
        'FieldMGPassword
        '
        Me.FieldMGPassword.Location = New System.Drawing.Point(144, 184)
        Me.FieldMGPassword.Name = "FieldMGPassword"
        Me.FieldMGPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.FieldMGPassword.Size = New System.Drawing.Size(151, 20)
        Me.FieldMGPassword.TabIndex = 3
        Me.FieldMGPassword.Text = ""
        '
        'FieldMGLogin
        '
        Me.FieldMGLogin.Location = New System.Drawing.Point(144, 152)
        Me.FieldMGLogin.Name = "FieldMGLogin"
        Me.FieldMGLogin.Size = New System.Drawing.Size(151, 20)
        Me.FieldMGLogin.TabIndex = 2
        Me.FieldMGLogin.Text = ""
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "SalesGenius password:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(46, 155)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "SalesGenius login:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 133)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(163, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "   Your SalesGenius account"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CancelButton2
        '
        Me.CancelButton2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CancelButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelButton2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton2.Location = New System.Drawing.Point(133, 241)
        Me.CancelButton2.Name = "CancelButton2"
        Me.CancelButton2.TabIndex = 6
        Me.CancelButton2.Text = "Cancel"
        '
        'OKButton2
        '
        Me.OKButton2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.OKButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton2.Location = New System.Drawing.Point(239, 241)
        Me.OKButton2.Name = "OKButton2"
        Me.OKButton2.TabIndex = 5
        Me.OKButton2.Text = "OK"
        '
        'ServerPrefsButton
        '
        Me.ServerPrefsButton.CausesValidation = False
        Me.ServerPrefsButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ServerPrefsButton.Location = New System.Drawing.Point(72, 302)
        Me.ServerPrefsButton.Name = "ServerPrefsButton"
        Me.ServerPrefsButton.Size = New System.Drawing.Size(72, 22)
        Me.ServerPrefsButton.TabIndex = 31
        Me.ServerPrefsButton.Text = "Server Prefs"
        '
        'FieldMGVersionInfo
        '
        Me.FieldMGVersionInfo.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.FieldMGVersionInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldMGVersionInfo.Location = New System.Drawing.Point(168, 31)
        Me.FieldMGVersionInfo.Name = "FieldMGVersionInfo"
        Me.FieldMGVersionInfo.Size = New System.Drawing.Size(132, 16)
        Me.FieldMGVersionInfo.TabIndex = 32
        Me.FieldMGVersionInfo.Text = "version"
        Me.FieldMGVersionInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(28, 124)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(151, 15)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "   Preferred E-mail server"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SendDebugButton
        '
        Me.SendDebugButton.CausesValidation = False
        Me.SendDebugButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SendDebugButton.Location = New System.Drawing.Point(160, 302)
        Me.SendDebugButton.Name = "SendDebugButton"
        Me.SendDebugButton.Size = New System.Drawing.Size(72, 22)
        Me.SendDebugButton.TabIndex = 38
        Me.SendDebugButton.Text = "Send Debug"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(11, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(174, 60)
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.LeaveInDraftsCheckBox)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.TestLoginButton)
        Me.Panel1.Controls.Add(Me.OKButton2)
        Me.Panel1.Controls.Add(Me.CancelButton2)
        Me.Panel1.Controls.Add(Me.ServerPrefsButton)
        Me.Panel1.Controls.Add(Me.SendDebugButton)
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel1.Location = New System.Drawing.Point(-8, 117)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(436, 369)
        Me.Panel1.TabIndex = 41
        '
        'LeaveInDraftsCheckBox
        '
        Me.LeaveInDraftsCheckBox.Location = New System.Drawing.Point(74, 332)
        Me.LeaveInDraftsCheckBox.Name = "LeaveInDraftsCheckBox"
        Me.LeaveInDraftsCheckBox.Size = New System.Drawing.Size(270, 24)
        Me.LeaveInDraftsCheckBox.TabIndex = 40
        Me.LeaveInDraftsCheckBox.Text = "Leave A Copy of Sent Emails In Drafts Folder"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Panel2.Location = New System.Drawing.Point(14, 290)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(299, 1)
        Me.Panel2.TabIndex = 39
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.SendViaMGServer)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.SendViaOutlookServer)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 127)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(302, 99)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        '
        'SendViaMGServer
        '
        Me.SendViaMGServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendViaMGServer.Location = New System.Drawing.Point(31, 33)
        Me.SendViaMGServer.Name = "SendViaMGServer"
        Me.SendViaMGServer.Size = New System.Drawing.Size(189, 24)
        Me.SendViaMGServer.TabIndex = 0
        Me.SendViaMGServer.Text = "SalesGenius mail server (faster)"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(17, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(165, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Send SalesGenius e-mails via:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SendViaOutlookServer
        '
        Me.SendViaOutlookServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendViaOutlookServer.Location = New System.Drawing.Point(31, 51)
        Me.SendViaOutlookServer.Name = "SendViaOutlookServer"
        Me.SendViaOutlookServer.Size = New System.Drawing.Size(187, 41)
        Me.SendViaOutlookServer.TabIndex = 35
        Me.SendViaOutlookServer.Text = "Your company/ISP mail server (if required by your organization)"
        Me.SendViaOutlookServer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(148, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 25)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "plug-in for Outlook"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(191, 51)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(109, 15)
        Me.LinkLabel1.TabIndex = 43
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "help & expert tips"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel1.UseMnemonic = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(299, 40)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "After composing your Outlook e-mail, make it a trackable SalesGenius e-mail by us" & _
        "ing the ""Send with SalesGenius"" button instead of the regular Outlook send butto" & _
        "n."
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(13, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(302, 83)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'MGPreferencesDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(327, 480)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FieldMGVersionInfo)
        Me.Controls.Add(Me.FieldMGPassword)
        Me.Controls.Add(Me.FieldMGLogin)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "MGPreferencesDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SalesGenius Preferences"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
