<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MGProgressDialog
    Inherits System.Windows.Forms.Form

    'Form erbt Dispose, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents TopMessage As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents BottomMessage As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TopMessage = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.BottomMessage = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TopMessage
        '
        Me.TopMessage.Location = New System.Drawing.Point(17, 13)
        Me.TopMessage.Name = "TopMessage"
        Me.TopMessage.Size = New System.Drawing.Size(344, 16)
        Me.TopMessage.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(19, 36)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(343, 12)
        Me.ProgressBar1.TabIndex = 1
        '
        'BottomMessage
        '
        Me.BottomMessage.Location = New System.Drawing.Point(35, 56)
        Me.BottomMessage.Name = "BottomMessage"
        Me.BottomMessage.Size = New System.Drawing.Size(219, 16)
        Me.BottomMessage.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(287, 52)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Cancel"
        Me.Button1.Visible = False
        '
        'MGProgressDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(378, 86)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.BottomMessage)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TopMessage)
        Me.Name = "MGProgressDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SalesGenius Progress"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
