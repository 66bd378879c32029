<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigureComposeInHTML
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ugbHTML As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents uceAlwaysReplyinHTML As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysReplyAllinHTML As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysForwardinHTML As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ugbPlainText As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents ugbRichText As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents uceUseDefaultAction As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysForwardinPlainText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysReplyAllinPlainText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysReplyinPlainText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysForwardinRichText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysReplyAllinRichText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents uceAlwaysReplyinRichText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ubSave As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ubClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents pbReplyFormat As System.Windows.Forms.PictureBox
    Friend WithEvents ttReplyConfiguration As System.Windows.Forms.ToolTip
    Friend WithEvents lblHeader As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ConfigureComposeInHTML))
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.ugbHTML = New Infragistics.Win.Misc.UltraGroupBox
        Me.uceAlwaysForwardinHTML = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyAllinHTML = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyinHTML = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ugbPlainText = New Infragistics.Win.Misc.UltraGroupBox
        Me.uceAlwaysForwardinPlainText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyAllinPlainText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyinPlainText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ugbRichText = New Infragistics.Win.Misc.UltraGroupBox
        Me.uceAlwaysForwardinRichText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyAllinRichText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceAlwaysReplyinRichText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.uceUseDefaultAction = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ubSave = New Infragistics.Win.Misc.UltraButton
        Me.ubClose = New Infragistics.Win.Misc.UltraButton
        Me.pbReplyFormat = New System.Windows.Forms.PictureBox
        Me.ttReplyConfiguration = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblHeader = New System.Windows.Forms.Label
        CType(Me.ugbHTML, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugbHTML.SuspendLayout()
        CType(Me.ugbPlainText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugbPlainText.SuspendLayout()
        CType(Me.ugbRichText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugbRichText.SuspendLayout()
        Me.SuspendLayout()
        '
        'ugbHTML
        '
        Appearance1.FontData.BoldAsString = "True"
        Appearance1.FontData.Name = "Arial"
        Appearance1.FontData.SizeInPoints = 11.0!
        Me.ugbHTML.Appearance = Appearance1
        Me.ugbHTML.Controls.Add(Me.uceAlwaysForwardinHTML)
        Me.ugbHTML.Controls.Add(Me.uceAlwaysReplyAllinHTML)
        Me.ugbHTML.Controls.Add(Me.uceAlwaysReplyinHTML)
        Me.ugbHTML.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ugbHTML.Location = New System.Drawing.Point(16, 88)
        Me.ugbHTML.Name = "ugbHTML"
        Me.ugbHTML.Size = New System.Drawing.Size(200, 120)
        Me.ugbHTML.TabIndex = 0
        Me.ugbHTML.Text = "HTML"
        Me.ugbHTML.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'uceAlwaysForwardinHTML
        '
        Appearance2.FontData.Name = "Tahoma"
        Appearance2.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysForwardinHTML.Appearance = Appearance2
        Me.uceAlwaysForwardinHTML.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinHTML.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinHTML.Location = New System.Drawing.Point(16, 88)
        Me.uceAlwaysForwardinHTML.Name = "uceAlwaysForwardinHTML"
        Me.uceAlwaysForwardinHTML.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysForwardinHTML.TabIndex = 2
        Me.uceAlwaysForwardinHTML.Text = "Always Forward in HTML"
        '
        'uceAlwaysReplyAllinHTML
        '
        Appearance3.FontData.Name = "Tahoma"
        Appearance3.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyAllinHTML.Appearance = Appearance3
        Me.uceAlwaysReplyAllinHTML.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinHTML.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinHTML.Location = New System.Drawing.Point(16, 56)
        Me.uceAlwaysReplyAllinHTML.Name = "uceAlwaysReplyAllinHTML"
        Me.uceAlwaysReplyAllinHTML.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyAllinHTML.TabIndex = 1
        Me.uceAlwaysReplyAllinHTML.Text = "Always Reply All in HTML"
        '
        'uceAlwaysReplyinHTML
        '
        Appearance4.FontData.Name = "Tahoma"
        Appearance4.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyinHTML.Appearance = Appearance4
        Me.uceAlwaysReplyinHTML.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinHTML.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinHTML.Location = New System.Drawing.Point(16, 24)
        Me.uceAlwaysReplyinHTML.Name = "uceAlwaysReplyinHTML"
        Me.uceAlwaysReplyinHTML.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyinHTML.TabIndex = 0
        Me.uceAlwaysReplyinHTML.Text = "Always Reply in HTML"
        '
        'ugbPlainText
        '
        Appearance5.FontData.Name = "Arial"
        Appearance5.FontData.SizeInPoints = 11.0!
        Me.ugbPlainText.Appearance = Appearance5
        Me.ugbPlainText.Controls.Add(Me.uceAlwaysForwardinPlainText)
        Me.ugbPlainText.Controls.Add(Me.uceAlwaysReplyAllinPlainText)
        Me.ugbPlainText.Controls.Add(Me.uceAlwaysReplyinPlainText)
        Me.ugbPlainText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ugbPlainText.Location = New System.Drawing.Point(232, 88)
        Me.ugbPlainText.Name = "ugbPlainText"
        Me.ugbPlainText.Size = New System.Drawing.Size(200, 120)
        Me.ugbPlainText.TabIndex = 1
        Me.ugbPlainText.Text = "Plain Text"
        Me.ugbPlainText.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'uceAlwaysForwardinPlainText
        '
        Appearance6.FontData.BoldAsString = "False"
        Appearance6.FontData.Name = "Tahoma"
        Appearance6.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysForwardinPlainText.Appearance = Appearance6
        Me.uceAlwaysForwardinPlainText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinPlainText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinPlainText.Location = New System.Drawing.Point(16, 88)
        Me.uceAlwaysForwardinPlainText.Name = "uceAlwaysForwardinPlainText"
        Me.uceAlwaysForwardinPlainText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysForwardinPlainText.TabIndex = 2
        Me.uceAlwaysForwardinPlainText.Text = "Always Forward in Plain Text"
        '
        'uceAlwaysReplyAllinPlainText
        '
        Appearance7.FontData.BoldAsString = "False"
        Appearance7.FontData.Name = "Tahoma"
        Appearance7.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyAllinPlainText.Appearance = Appearance7
        Me.uceAlwaysReplyAllinPlainText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinPlainText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinPlainText.Location = New System.Drawing.Point(16, 56)
        Me.uceAlwaysReplyAllinPlainText.Name = "uceAlwaysReplyAllinPlainText"
        Me.uceAlwaysReplyAllinPlainText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyAllinPlainText.TabIndex = 1
        Me.uceAlwaysReplyAllinPlainText.Text = "Always Reply All in Plain Text"
        '
        'uceAlwaysReplyinPlainText
        '
        Appearance8.FontData.BoldAsString = "False"
        Appearance8.FontData.Name = "Tahoma"
        Appearance8.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyinPlainText.Appearance = Appearance8
        Me.uceAlwaysReplyinPlainText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinPlainText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinPlainText.Location = New System.Drawing.Point(16, 24)
        Me.uceAlwaysReplyinPlainText.Name = "uceAlwaysReplyinPlainText"
        Me.uceAlwaysReplyinPlainText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyinPlainText.TabIndex = 0
        Me.uceAlwaysReplyinPlainText.Text = "Always Reply in Plain Text"
        '
        'ugbRichText
        '
        Appearance9.FontData.BoldAsString = "True"
        Appearance9.FontData.Name = "Arial"
        Appearance9.FontData.SizeInPoints = 11.0!
        Me.ugbRichText.Appearance = Appearance9
        Me.ugbRichText.Controls.Add(Me.uceAlwaysForwardinRichText)
        Me.ugbRichText.Controls.Add(Me.uceAlwaysReplyAllinRichText)
        Me.ugbRichText.Controls.Add(Me.uceAlwaysReplyinRichText)
        Me.ugbRichText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ugbRichText.Location = New System.Drawing.Point(16, 224)
        Me.ugbRichText.Name = "ugbRichText"
        Me.ugbRichText.Size = New System.Drawing.Size(200, 120)
        Me.ugbRichText.TabIndex = 2
        Me.ugbRichText.Text = "Rich Text"
        Me.ugbRichText.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'uceAlwaysForwardinRichText
        '
        Appearance10.FontData.Name = "Tahoma"
        Appearance10.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysForwardinRichText.Appearance = Appearance10
        Me.uceAlwaysForwardinRichText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinRichText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysForwardinRichText.Location = New System.Drawing.Point(16, 88)
        Me.uceAlwaysForwardinRichText.Name = "uceAlwaysForwardinRichText"
        Me.uceAlwaysForwardinRichText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysForwardinRichText.TabIndex = 2
        Me.uceAlwaysForwardinRichText.Text = "Always Forward in Rich Text"
        '
        'uceAlwaysReplyAllinRichText
        '
        Appearance11.FontData.Name = "Tahoma"
        Appearance11.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyAllinRichText.Appearance = Appearance11
        Me.uceAlwaysReplyAllinRichText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinRichText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyAllinRichText.Location = New System.Drawing.Point(16, 56)
        Me.uceAlwaysReplyAllinRichText.Name = "uceAlwaysReplyAllinRichText"
        Me.uceAlwaysReplyAllinRichText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyAllinRichText.TabIndex = 1
        Me.uceAlwaysReplyAllinRichText.Text = "Always Reply All in Rich Text"
        '
        'uceAlwaysReplyinRichText
        '
        Appearance12.FontData.Name = "Tahoma"
        Appearance12.FontData.SizeInPoints = 8.0!
        Me.uceAlwaysReplyinRichText.Appearance = Appearance12
        Me.uceAlwaysReplyinRichText.BackColor = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinRichText.BackColorInternal = System.Drawing.Color.Transparent
        Me.uceAlwaysReplyinRichText.Location = New System.Drawing.Point(16, 24)
        Me.uceAlwaysReplyinRichText.Name = "uceAlwaysReplyinRichText"
        Me.uceAlwaysReplyinRichText.Size = New System.Drawing.Size(176, 20)
        Me.uceAlwaysReplyinRichText.TabIndex = 0
        Me.uceAlwaysReplyinRichText.Text = "Always Reply in Rich Text"
        '
        'uceUseDefaultAction
        '
        Appearance13.FontData.BoldAsString = "True"
        Appearance13.FontData.Name = "Tahoma"
        Appearance13.FontData.SizeInPoints = 8.0!
        Me.uceUseDefaultAction.Appearance = Appearance13
        Me.uceUseDefaultAction.Location = New System.Drawing.Point(16, 64)
        Me.uceUseDefaultAction.Name = "uceUseDefaultAction"
        Me.uceUseDefaultAction.Size = New System.Drawing.Size(176, 20)
        Me.uceUseDefaultAction.TabIndex = 3
        Me.uceUseDefaultAction.Text = "Use Default Action"
        '
        'ubSave
        '
        Appearance14.Image = CType(resources.GetObject("Appearance14.Image"), Object)
        Me.ubSave.Appearance = Appearance14
        Me.ubSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ubSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ubSave.Location = New System.Drawing.Point(232, 224)
        Me.ubSave.Name = "ubSave"
        Me.ubSave.Size = New System.Drawing.Size(96, 24)
        Me.ubSave.TabIndex = 4
        Me.ubSave.Text = "Save"
        '
        'ubClose
        '
        Appearance15.Image = CType(resources.GetObject("Appearance15.Image"), Object)
        Me.ubClose.Appearance = Appearance15
        Me.ubClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ubClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ubClose.Location = New System.Drawing.Point(336, 224)
        Me.ubClose.Name = "ubClose"
        Me.ubClose.Size = New System.Drawing.Size(96, 24)
        Me.ubClose.TabIndex = 5
        Me.ubClose.Text = "Close"
        '
        'pbReplyFormat
        '
        Me.pbReplyFormat.BackColor = System.Drawing.Color.Transparent
        Me.pbReplyFormat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbReplyFormat.Image = CType(resources.GetObject("pbReplyFormat.Image"), System.Drawing.Image)
        Me.pbReplyFormat.Location = New System.Drawing.Point(232, 264)
        Me.pbReplyFormat.Name = "pbReplyFormat"
        Me.pbReplyFormat.Size = New System.Drawing.Size(200, 80)
        Me.pbReplyFormat.TabIndex = 6
        Me.pbReplyFormat.TabStop = False
        Me.pbReplyFormat.Tag = "click"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Black
        Me.lblHeader.Location = New System.Drawing.Point(16, 16)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(416, 32)
        Me.lblHeader.TabIndex = 7
        Me.lblHeader.Text = "Choose the default Reply, Reply All, Forward E-Mail format you like from the opti" & _
            "ons shown below"
        '
        'ConfigureComposeInHTML
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(446, 356)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.pbReplyFormat)
        Me.Controls.Add(Me.ubClose)
        Me.Controls.Add(Me.ubSave)
        Me.Controls.Add(Me.uceUseDefaultAction)
        Me.Controls.Add(Me.ugbRichText)
        Me.Controls.Add(Me.ugbPlainText)
        Me.Controls.Add(Me.ugbHTML)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigureComposeInHTML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EvvaVio - Reply Format Configurator"
        CType(Me.ugbHTML, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugbHTML.ResumeLayout(False)
        CType(Me.ugbPlainText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugbPlainText.ResumeLayout(False)
        CType(Me.ugbRichText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugbRichText.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
