Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' The Preferences dialog: the user picks an Outlook folder in the tree (or types its path) and
''' a directory to save its attachments to, and adds or removes such pairs in the module's
''' PairHolder. A pair's mails already in the folder can be processed at once through
''' AddinModule.ManualInvoke.
''' </summary>
Public Class frmFolderSelection

    Private pairHolder As PairHolder

    Public Sub New(ByVal folders As Outlook.Folders, ByVal pairHolder As PairHolder)
        InitializeComponent()
        Me.pairHolder = pairHolder
        ' The tree's PathSeparator is "\", so a node's FullPath is the form
        ' AddinModule.GetFolderFromFullPath reads.
        AddFolderNodes(tvFolders.Nodes, folders)
        For Each p As Pair In pairHolder.pairs
            lstPairs.Items.Add(PairText(p))
        Next
    End Sub

    Private Sub AddFolderNodes(ByVal nodes As TreeNodeCollection, ByVal folders As Outlook.Folders)
        Dim i As Integer
        For i = 1 To folders.Count
            Dim folder As Outlook.MAPIFolder = folders.Item(i)
            AddFolderNodes(nodes.Add(folder.Name).Nodes, folder.Folders)
        Next
    End Sub

    Private Function PairText(ByVal p As Pair) As String
        Return p.olFolderPath & "  ->  " & p.savePath
    End Function

    Private Sub tvFolders_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvFolders.AfterSelect
        txtFolderPath.Text = e.Node.FullPath
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim dlg As New FolderBrowserDialog
        dlg.SelectedPath = txtSavePath.Text
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            txtSavePath.Text = dlg.SelectedPath
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Dim folderPath As String = txtFolderPath.Text.Trim()
        Dim savePath As String = txtSavePath.Text.Trim()
        If folderPath = "" Or savePath = "" Then
            MessageBox.Show("Select an Outlook folder and a directory to save its attachments to.", "Attachment Auto Saver")
            Return
        End If
        If Not Directory.Exists(savePath) Then
            MessageBox.Show("The directory does not exist: " & savePath, "Attachment Auto Saver")
            Return
        End If
        ' The module joins savePath and the file name without a separator.
        If Not savePath.EndsWith(Path.DirectorySeparatorChar) Then
            savePath = savePath & Path.DirectorySeparatorChar
        End If
        Dim p As New Pair
        p.olFolderPath = folderPath
        p.savePath = savePath
        pairHolder.pairs.Add(p)
        lstPairs.SelectedIndex = lstPairs.Items.Add(PairText(p))
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim i As Integer = lstPairs.SelectedIndex
        If i >= 0 Then
            pairHolder.pairs.RemoveAt(i)
            lstPairs.Items.RemoveAt(i)
        End If
    End Sub

    Private Sub btnSaveNow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveNow.Click
        Dim i As Integer = lstPairs.SelectedIndex
        If i < 0 Then
            Return
        End If
        Dim p As Pair = CType(pairHolder.pairs(i), Pair)
        Dim count As Integer = AddinModule.ManualInvoke(p.olFolderPath, p.savePath)
        MessageBox.Show(count.ToString() & " attachment(s) saved to " & p.savePath, "Attachment Auto Saver")
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
