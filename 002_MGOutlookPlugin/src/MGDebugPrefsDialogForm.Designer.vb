Partial Public Class MGDebugPrefsDialog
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonDebug1 As System.Windows.Forms.Button
    Friend WithEvents ButtonDebug2 As System.Windows.Forms.Button
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.ButtonDebug1 = New System.Windows.Forms.Button
        Me.ButtonDebug2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(242, 162)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Server Preferences:"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(22, 52)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(180, 24)
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.Text = "staging.vendor.example"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(118, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Example: staging"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(35, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Test directory:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(120, 112)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(92, 20)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Text = ""
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(22, 80)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(165, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "dev.vendor.example"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(22, 25)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(180, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "www.vendor.example"
        '
        'ButtonDebug1
        '
        Me.ButtonDebug1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonDebug1.Location = New System.Drawing.Point(190, 192)
        Me.ButtonDebug1.Name = "ButtonDebug1"
        Me.ButtonDebug1.TabIndex = 1
        Me.ButtonDebug1.Text = "Cancel"
        '
        'ButtonDebug2
        '
        Me.ButtonDebug2.CausesValidation = False
        Me.ButtonDebug2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonDebug2.Location = New System.Drawing.Point(104, 192)
        Me.ButtonDebug2.Name = "ButtonDebug2"
        Me.ButtonDebug2.TabIndex = 2
        Me.ButtonDebug2.Text = "OK"
        '
        'MGDebugPrefsDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(292, 229)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonDebug2)
        Me.Controls.Add(Me.ButtonDebug1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "MGDebugPrefsDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SalesGenius"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
