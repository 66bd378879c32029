Imports Microsoft.Win32
Module modMain
    ''' <summary>
    ''' Each text equals a caption given to a context-menu item in
    ''' obdelixOutlookEvents_CommandBarsUpdate.
    ''' </summary>
    Public Const USE_DEFAULT_ACTION As String = "Use Default Action"
    Public Const REPLY_IN_HTML As String = "Reply in HTML"
    Public Const REPLY_ALL_IN_HTML As String = "Reply All in HTML"
    Public Const FORWARD_IN_HTML As String = "Forward in HTML"
    Public Const REPLY_IN_RICH_TEXT As String = "Reply in Rich Text"
    Public Const REPLY_ALL_IN_RICH_TEXT As String = "Reply All in Rich Text"
    Public Const FORWARD_IN_RICH_TEXT As String = "Forward in Rich Text"
    Public Const REPLY_IN_PLAIN_TEXT As String = "Reply in Plain Text"
    Public Const REPLY_ALL_IN_PLAIN_TEXT As String = "Reply All in Plain Text"
    Public Const FORWARD_IN_PLAIN_TEXT As String = "Forward in Plain Text"

    ''' <summary>
    ''' These have no As clause, so their type comes from the assigned value. They are value names
    ''' stored under REG_PATH.
    ''' </summary>
    Public REG_NAME_USE_DEFAULT = "UseDefault"
    Public REG_NAME_USE_FORWARD = "Forward"
    Public REG_NAME_USE_REPLY_ALL = "Reply All"
    Public REG_NAME_USE_REPLY = "Reply"

    Public REG_VALUE_HTML = "HTML"
    Public REG_VALUE_PLAIN_TEXT = "Text"
    Public REG_VALUE_RICH_TEXT = "RichText"
    ''' <summary>
    ''' This one holds a Boolean, unlike the string values above.
    ''' </summary>
    Public REG_VALUE_DEFAULT_FORMAT = True

    Public REG_PATH = "Software\EvvaVio\Reply Format Configurator"

    Public REPLY_FORMAT As String
    Public REPLY_ALL_FORMAT As String
    Public FORWARD_FORMAT As String
    Public USE_DEFAULT As Boolean

    ''' <summary>
    ''' Reads the saved choice into the four globals above. regKey is Nothing when REG_PATH did not
    ''' exist as it was opened; the key is then looked up again, and without it the defaults apply.
    ''' </summary>
    Public Sub ReadReplyFormats(ByVal regKey As RegistryKey)
        If regKey Is Nothing Then
            regKey = Registry.CurrentUser.OpenSubKey(REG_PATH)
        End If
        USE_DEFAULT = REG_VALUE_DEFAULT_FORMAT
        REPLY_FORMAT = ""
        REPLY_ALL_FORMAT = ""
        FORWARD_FORMAT = ""
        If Not regKey Is Nothing Then
            USE_DEFAULT = CBool(regKey.GetValue(REG_NAME_USE_DEFAULT, REG_VALUE_DEFAULT_FORMAT))
            REPLY_FORMAT = CStr(regKey.GetValue(REG_NAME_USE_REPLY, ""))
            REPLY_ALL_FORMAT = CStr(regKey.GetValue(REG_NAME_USE_REPLY_ALL, ""))
            FORWARD_FORMAT = CStr(regKey.GetValue(REG_NAME_USE_FORWARD, ""))
        End If
    End Sub

    ''' <summary>
    ''' Gives a new reply or forward the body format that one of the REG_VALUE_* texts names; any
    ''' other text leaves Outlook's own format.
    ''' </summary>
    Public Sub SetBodyFormat(ByVal item As Object, ByVal format As String)
        Select Case format
            Case REG_VALUE_HTML
                item.BodyFormat = Outlook.OlBodyFormat.olFormatHTML
            Case REG_VALUE_RICH_TEXT
                item.BodyFormat = Outlook.OlBodyFormat.olFormatRichText
            Case REG_VALUE_PLAIN_TEXT
                item.BodyFormat = Outlook.OlBodyFormat.olFormatPlain
        End Select
    End Sub
End Module
