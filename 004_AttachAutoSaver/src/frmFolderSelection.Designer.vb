<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFolderSelection
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFolders As System.Windows.Forms.Label
    Friend WithEvents tvFolders As System.Windows.Forms.TreeView
    Friend WithEvents txtFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSavePath As System.Windows.Forms.Label
    Friend WithEvents txtSavePath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblPairs As System.Windows.Forms.Label
    Friend WithEvents lstPairs As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnSaveNow As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFolders = New System.Windows.Forms.Label
        Me.tvFolders = New System.Windows.Forms.TreeView
        Me.txtFolderPath = New System.Windows.Forms.TextBox
        Me.lblSavePath = New System.Windows.Forms.Label
        Me.txtSavePath = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lblPairs = New System.Windows.Forms.Label
        Me.lstPairs = New System.Windows.Forms.ListBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnSaveNow = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFolders
        '
        Me.lblFolders.Location = New System.Drawing.Point(12, 9)
        Me.lblFolders.Name = "lblFolders"
        Me.lblFolders.Size = New System.Drawing.Size(220, 16)
        Me.lblFolders.Text = "Outlook folder:"
        '
        'tvFolders
        '
        Me.tvFolders.HideSelection = False
        Me.tvFolders.Location = New System.Drawing.Point(12, 28)
        Me.tvFolders.Name = "tvFolders"
        Me.tvFolders.PathSeparator = "\"
        Me.tvFolders.Size = New System.Drawing.Size(220, 224)
        Me.tvFolders.TabIndex = 0
        '
        'txtFolderPath
        '
        Me.txtFolderPath.Location = New System.Drawing.Point(12, 258)
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.Size = New System.Drawing.Size(220, 20)
        Me.txtFolderPath.TabIndex = 1
        '
        'lblSavePath
        '
        Me.lblSavePath.Location = New System.Drawing.Point(244, 9)
        Me.lblSavePath.Name = "lblSavePath"
        Me.lblSavePath.Size = New System.Drawing.Size(300, 16)
        Me.lblSavePath.Text = "Save attachments to:"
        '
        'txtSavePath
        '
        Me.txtSavePath.Location = New System.Drawing.Point(244, 28)
        Me.txtSavePath.Name = "txtSavePath"
        Me.txtSavePath.Size = New System.Drawing.Size(220, 20)
        Me.txtSavePath.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(470, 26)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(244, 56)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        '
        'lblPairs
        '
        Me.lblPairs.Location = New System.Drawing.Point(244, 90)
        Me.lblPairs.Name = "lblPairs"
        Me.lblPairs.Size = New System.Drawing.Size(300, 16)
        Me.lblPairs.Text = "Watched folders:"
        '
        'lstPairs
        '
        Me.lstPairs.HorizontalScrollbar = True
        Me.lstPairs.Location = New System.Drawing.Point(244, 109)
        Me.lstPairs.Name = "lstPairs"
        Me.lstPairs.Size = New System.Drawing.Size(301, 134)
        Me.lstPairs.TabIndex = 4
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(244, 255)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 5
        Me.btnRemove.Text = "Remove"
        '
        'btnSaveNow
        '
        Me.btnSaveNow.Location = New System.Drawing.Point(325, 255)
        Me.btnSaveNow.Name = "btnSaveNow"
        Me.btnSaveNow.Size = New System.Drawing.Size(139, 23)
        Me.btnSaveNow.TabIndex = 6
        Me.btnSaveNow.Text = "Save Existing Now"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(470, 255)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        '
        'frmFolderSelection
        '
        Me.AcceptButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(557, 290)
        Me.Controls.Add(Me.lblFolders)
        Me.Controls.Add(Me.tvFolders)
        Me.Controls.Add(Me.txtFolderPath)
        Me.Controls.Add(Me.lblSavePath)
        Me.Controls.Add(Me.txtSavePath)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lblPairs)
        Me.Controls.Add(Me.lstPairs)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnSaveNow)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFolderSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Attachment Auto Saver - Preferences"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
