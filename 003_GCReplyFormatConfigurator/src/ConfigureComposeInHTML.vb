Imports Microsoft.Win32
Partial Public Class ConfigureComposeInHTML
    ''' <summary>
    ''' Opened writable once per form. OpenSubKey returns Nothing when the key does not exist, so
    ''' any later use must allow for that.
    ''' </summary>
    Private regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(CStr(REG_PATH), True)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The controls exist only after InitializeComponent, so the handlers must be attached
        ' after it.
        AddHandler uceAlwaysReplyinHTML.CheckedChanged, AddressOf uceAlwaysReplyinHTML_CheckedChanged
        AddHandler uceAlwaysReplyAllinHTML.CheckedChanged, AddressOf uceAlwaysReplyAllinHTML_CheckedChanged
        AddHandler uceAlwaysForwardinHTML.CheckedChanged, AddressOf uceAlwaysForwardinHTML_CheckedChanged
        AddHandler uceUseDefaultAction.CheckedChanged, AddressOf uceUseDefaultAction_CheckedChanged
        AddHandler uceAlwaysForwardinPlainText.CheckedChanged, AddressOf uceAlwaysForwardinPlainText_CheckedChanged
        AddHandler uceAlwaysReplyAllinPlainText.CheckedChanged, AddressOf uceAlwaysReplyAllinPlainText_CheckedChanged
        AddHandler uceAlwaysReplyinPlainText.CheckedChanged, AddressOf uceAlwaysReplyinPlainText_CheckedChanged
        AddHandler uceAlwaysForwardinRichText.CheckedChanged, AddressOf uceAlwaysForwardinRichText_CheckedChanged
        AddHandler uceAlwaysReplyAllinRichText.CheckedChanged, AddressOf uceAlwaysReplyAllinRichText_CheckedChanged
        AddHandler uceAlwaysReplyinRichText.CheckedChanged, AddressOf uceAlwaysReplyinRichText_CheckedChanged
        AddHandler ubSave.Click, AddressOf ubSave_Click
        AddHandler ubClose.Click, AddressOf ubClose_Click
    End Sub

    Private Sub pbReplyFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbReplyFormat.Click
        Process.Start("http://www.replytools.example/products/reply-configurator.html")
    End Sub

    ''' <summary>
    ''' This fires whatever control has focus only because the designer sets KeyPreview to True.
    ''' </summary>
    Private Sub ConfigureComposeInHTML_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
End Class
