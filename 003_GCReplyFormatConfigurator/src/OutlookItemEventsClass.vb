' Follows the events of one Outlook item, and when that item is replied to, replied to all or
' forwarded, it sets the new item's body format from the saved choice. Each of the three handlers
' calls ReadReplyFormats at the moment of the event, so a newly saved choice applies from the next
' action on. The registry key is opened once in the constructor and handed to every read.
Imports Microsoft.Win32
''' <summary>
''' This is the item event sink. Reply, ReplyAll and Forward give the new item the saved format
''' unless the default action is chosen; every other handler is empty, so no event is cancelled.
''' </summary>
Public Class OutlookItemEventsClass
    Inherits ObroVik.MSO.OBDELIXOutlookItemEvents

    ''' <summary>
    ''' Opened writable under HKCU. It is Nothing if REG_PATH did not exist at construction, and
    ''' ReadReplyFormats then looks the key up again on each call.
    ''' </summary>
    Private regKey As RegistryKey

    ''' <summary>
    ''' AddinModule builds one instance on its first selection change.
    ''' </summary>
    Public Sub New(ByVal OBDELIXModule As ObroVik.MSO.OBDELIXAddinModule)
        MyBase.New(OBDELIXModule)
        regKey = Registry.CurrentUser.OpenSubKey(REG_PATH, True)
    End Sub

    Public Overrides Sub ProcessAttachmentAdd(ByVal Attachment As Object)
    End Sub

    Public Overrides Sub ProcessAttachmentRead(ByVal Attachment As Object)
    End Sub

    ''' <summary>
    ''' The handlers that take OBDELIXCancelEventArgs leave it untouched, so Outlook goes ahead with the
    ''' action.
    ''' </summary>
    Public Overrides Sub ProcessBeforeAttachmentSave(ByVal Attachment As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessBeforeCheckNames(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessClose(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessCustomAction(ByVal Action As Object, ByVal Response As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessCustomPropertyChange(ByVal Name As String)
    End Sub

    Public Overrides Sub ProcessOpen(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessPropertyChange(ByVal Name As String)
    End Sub

    Public Overrides Sub ProcessRead()
    End Sub

    Public Overrides Sub ProcessSend(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessWrite(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessBeforeDelete(ByVal Item As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessAttachmentRemove(ByVal ByValAttachment As Object)
    End Sub

    Public Overrides Sub ProcessBeforeAttachmentAdd(ByVal Attachment As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessBeforeAttachmentPreview(ByVal Attachment As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessBeforeAttachmentRead(ByVal Attachment As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessBeforeAttachmentWriteToTempFile(ByVal Attachment As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    Public Overrides Sub ProcessUnload()
    End Sub

    Public Overrides Sub ProcessBeforeAutoSave(ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
    End Sub

    ''' <summary>
    ''' Response is the newly created reply. For example, UseDefault = False and Reply = "RichText"
    ''' gives olFormatRichText, while a missing UseDefault reads as True and leaves Outlook's own
    ''' format.
    ''' </summary>
    Public Overrides Sub ProcessReply(ByVal Response As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
        ReadReplyFormats(regKey)
        ' An empty or unrecognised stored value matches no case in SetBodyFormat, so the format
        ' stays as Outlook set it.
        If Not USE_DEFAULT Then SetBodyFormat(Response, REPLY_FORMAT)
    End Sub

    Public Overrides Sub ProcessReplyAll(ByVal Response As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
        ReadReplyFormats(regKey)
        ' Works like ProcessReply but uses the stored "Reply All" value.
        If Not USE_DEFAULT Then SetBodyFormat(Response, REPLY_ALL_FORMAT)
    End Sub

    Public Overrides Sub ProcessForward(ByVal Forward As Object, ByVal E As ObroVik.MSO.OBDELIXCancelEventArgs)
        ReadReplyFormats(regKey)
        ' Works like ProcessReply but uses the stored "Forward" value on the forwarded item.
        If Not USE_DEFAULT Then SetBodyFormat(Forward, FORWARD_FORMAT)
    End Sub

End Class
