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
End Module
