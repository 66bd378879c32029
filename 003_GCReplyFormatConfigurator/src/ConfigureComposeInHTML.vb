Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinEditors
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
        ' Save and Close are wired here like the check boxes, while Load, the picture box click
        ' and KeyDown use Handles clauses instead.
        AddHandler ubSave.Click, AddressOf ubSave_Click
        AddHandler ubClose.Click, AddressOf ubClose_Click
    End Sub

    ''' <summary>
    ''' Shows the saved choice: one format per action, and "Use Default Action", which leaves all
    ''' three to Outlook.
    ''' </summary>
    Private Sub ConfigureComposeInHTML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the ShowFormat calls and the USE_DEFAULT read, which use the shared values.
        ' regKey is passed as it stands and may be Nothing.
        ReadReplyFormats(regKey)
        ShowFormat(REPLY_FORMAT, uceAlwaysReplyinHTML, uceAlwaysReplyinRichText, uceAlwaysReplyinPlainText)
        ShowFormat(REPLY_ALL_FORMAT, uceAlwaysReplyAllinHTML, uceAlwaysReplyAllinRichText, uceAlwaysReplyAllinPlainText)
        ShowFormat(FORWARD_FORMAT, uceAlwaysForwardinHTML, uceAlwaysForwardinRichText, uceAlwaysForwardinPlainText)
        uceUseDefaultAction.Checked = USE_DEFAULT
        ' Called directly because setting Checked to the value it already has raises no
        ' CheckedChanged. Without this call, the group boxes could keep the wrong enabled state
        ' when USE_DEFAULT matches the control's initial value.
        uceUseDefaultAction_CheckedChanged(uceUseDefaultAction, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Each box is checked only when the stored format equals its constant, so an empty or unknown
    ''' value leaves all three boxes clear. The setters fire the CheckedChanged handlers attached in
    ''' the constructor, but at most one of the three comparisons is true, so KeepOneFormat clears
    ''' nothing that should stay checked.
    ''' </summary>
    Private Sub ShowFormat(ByVal format As String, ByVal html As UltraCheckEditor, ByVal richText As UltraCheckEditor, ByVal plainText As UltraCheckEditor)
        html.Checked = (format = REG_VALUE_HTML)
        richText.Checked = (format = REG_VALUE_RICH_TEXT)
        plainText.Checked = (format = REG_VALUE_PLAIN_TEXT)
    End Sub

    ''' <summary>
    ''' Boxes are tested in the order HTML, Rich Text, Plain Text. KeepOneFormat normally leaves at
    ''' most one checked, so the order matters only if that rule is bypassed. An action with no box
    ''' checked returns "", and that is what gets saved.
    ''' </summary>
    Private Function CheckedFormat(ByVal html As UltraCheckEditor, ByVal richText As UltraCheckEditor, ByVal plainText As UltraCheckEditor) As String
        If html.Checked Then Return REG_VALUE_HTML
        If richText.Checked Then Return REG_VALUE_RICH_TEXT
        If plainText.Checked Then Return REG_VALUE_PLAIN_TEXT
        Return ""
    End Function

    ''' <summary>
    ''' One format per action: checking a box clears the other two boxes of its action.
    ''' </summary>
    Private Sub KeepOneFormat(ByVal box As UltraCheckEditor, ByVal other1 As UltraCheckEditor, ByVal other2 As UltraCheckEditor)
        ' Unchecking a box does nothing, so an action can end with no format at all. Clearing the
        ' two others raises their handlers, but they see Checked = False and stop, so the calls do
        ' not loop.
        If box.Checked Then
            other1.Checked = False
            other2.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Each handler passes its own box first, then the two other boxes of the same action. Example:
    ''' with Reply HTML checked, checking Reply Rich Text clears Reply HTML and Reply Plain Text,
    ''' and CheckedFormat then returns REG_VALUE_RICH_TEXT for Reply.
    ''' </summary>
    Private Sub uceAlwaysReplyinHTML_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyinHTML, uceAlwaysReplyinRichText, uceAlwaysReplyinPlainText)
    End Sub

    Private Sub uceAlwaysReplyinRichText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyinRichText, uceAlwaysReplyinHTML, uceAlwaysReplyinPlainText)
    End Sub

    Private Sub uceAlwaysReplyinPlainText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyinPlainText, uceAlwaysReplyinHTML, uceAlwaysReplyinRichText)
    End Sub

    ''' <summary>
    ''' Same pattern for Reply All: the box raising the event comes first, then its two siblings.
    ''' </summary>
    Private Sub uceAlwaysReplyAllinHTML_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyAllinHTML, uceAlwaysReplyAllinRichText, uceAlwaysReplyAllinPlainText)
    End Sub

    Private Sub uceAlwaysReplyAllinRichText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyAllinRichText, uceAlwaysReplyAllinHTML, uceAlwaysReplyAllinPlainText)
    End Sub

    Private Sub uceAlwaysReplyAllinPlainText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysReplyAllinPlainText, uceAlwaysReplyAllinHTML, uceAlwaysReplyAllinRichText)
    End Sub

    ''' <summary>
    ''' Same pattern for Forward: the box raising the event comes first, then its two siblings.
    ''' </summary>
    Private Sub uceAlwaysForwardinHTML_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysForwardinHTML, uceAlwaysForwardinRichText, uceAlwaysForwardinPlainText)
    End Sub

    Private Sub uceAlwaysForwardinRichText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysForwardinRichText, uceAlwaysForwardinHTML, uceAlwaysForwardinPlainText)
    End Sub

    Private Sub uceAlwaysForwardinPlainText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepOneFormat(uceAlwaysForwardinPlainText, uceAlwaysForwardinHTML, uceAlwaysForwardinRichText)
    End Sub

    ''' <summary>
    ''' The default action leaves every format to Outlook, so the format boxes are off while it is
    ''' checked; their choice is kept and saved beside it.
    ''' </summary>
    Private Sub uceUseDefaultAction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only Enabled changes; Checked states are untouched, so the boxes show the earlier choice
        ' again when the default action is cleared.
        ugbHTML.Enabled = Not uceUseDefaultAction.Checked
        ugbRichText.Enabled = Not uceUseDefaultAction.Checked
        ugbPlainText.Enabled = Not uceUseDefaultAction.Checked
    End Sub

    ''' <summary>
    ''' Stores the choice under REG_PATH in the current user's registry, creating the key the first
    ''' time.
    ''' </summary>
    Private Sub ubSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The shared fields are overwritten before any registry write, so they already hold the
        ' new choice if a later write throws.
        USE_DEFAULT = uceUseDefaultAction.Checked
        REPLY_FORMAT = CheckedFormat(uceAlwaysReplyinHTML, uceAlwaysReplyinRichText, uceAlwaysReplyinPlainText)
        REPLY_ALL_FORMAT = CheckedFormat(uceAlwaysReplyAllinHTML, uceAlwaysReplyAllinRichText, uceAlwaysReplyAllinPlainText)
        FORWARD_FORMAT = CheckedFormat(uceAlwaysForwardinHTML, uceAlwaysForwardinRichText, uceAlwaysForwardinPlainText)
        ' regKey is Nothing only when the key was missing when the form was created. CreateSubKey
        ' returns a writable key, and it is kept so that later saves in the same form reuse it.
        If regKey Is Nothing Then
            regKey = Registry.CurrentUser.CreateSubKey(CStr(REG_PATH))
        End If
        regKey.SetValue(REG_NAME_USE_DEFAULT, USE_DEFAULT)
        ' An action with no box checked is written as "", which ShowFormat later shows as all
        ' three boxes clear.
        regKey.SetValue(REG_NAME_USE_REPLY, REPLY_FORMAT)
        regKey.SetValue(REG_NAME_USE_REPLY_ALL, REPLY_ALL_FORMAT)
        regKey.SetValue(REG_NAME_USE_FORWARD, FORWARD_FORMAT)
    End Sub

    Private Sub ubClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes without saving, so changes since the last Save are dropped.
        Me.Close()
    End Sub

    Private Sub pbReplyFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbReplyFormat.Click
        ' Hands the address to the shell, which opens it with the default handler for the link.
        Process.Start("http://www.replytools.example/products/reply-configurator.html")
    End Sub

    ''' <summary>
    ''' This fires whatever control has focus only because the designer sets KeyPreview to True.
    ''' </summary>
    Private Sub ConfigureComposeInHTML_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape behaves like the Close button: the form closes and unsaved changes are dropped.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
End Class
