Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core
Imports GC___Reply_Format_Configurator

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' GCReplyFormatConfigurator as the Outlook stand-in loads it, with a plain-text mail selected in
''' the Inbox and no saved choice.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    ''' <summary>
    ''' The add-in keeps its saved choice under this key; deleting it in both the constructor and
    ''' Dispose gives each test the no-saved-choice start.
    ''' </summary>
    Private Const RegPath As String = "Software\EvvaVio\Reply Format Configurator"
    ''' <summary>
    ''' Unlike the AttachAutoSaver tests, every test here runs with Outlook started in the
    ''' constructor and quit in Dispose.
    ''' </summary>
    Private ReadOnly host As OfficeHost.Host
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "gc-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Passing False as throwOnMissingSubKey lets the delete pass quietly when no choice has
        ' been saved yet.
        Registry.CurrentUser.DeleteSubKeyTree(RegPath, False)
        Environment.SetEnvironmentVariable("OFFICEHOST_DATA", work)
        OfficeHost.Host.Out = New StringWriter
        ' The ProgId differs from the GC___Reply_Format_Configurator namespace that the test
        ' imports; the host starts the add-in under the ProgId given here.
        host = StartOutlookWith(GetType(AddinModule), "GCReplyConfiguration.AddinModule")
        host.Execute("mail subject=Hello format=plain body=text")
        ' The one plain-text mail is selected so that the reply, forward and context-menu commands
        ' act on it.
        host.Execute("select 1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        QuitOutlook(host, GetType(AddinModule))
        Registry.CurrentUser.DeleteSubKeyTree(RegPath, False)
        If Directory.Exists(work) Then Directory.Delete(work, True)
    End Sub

    Private Function Dialog() As ConfigureComposeInHTML
        ' Single throws unless exactly one dialog is open, so every Box call also checks that the
        ' dialog is showing once.
        Return Application.OpenForms.OfType(Of ConfigureComposeInHTML)().Single()
    End Function

    Private Function Box(ByVal name As String) As CheckBox
        ' Searching all children finds boxes nested inside group boxes; (0) takes the first
        ' control of that name.
        Return CType(Dialog().Controls.Find(name, True)(0), CheckBox)
    End Function

    ''' <summary>
    ''' SetValue stores the Boolean as the string "True" or "False", which the tests read back with
    ''' CStr; an empty format string stands for no format chosen for that action.
    ''' </summary>
    Private Sub Save(ByVal useDefault As Boolean, ByVal reply As String, ByVal replyAll As String, ByVal forward As String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegPath)
            key.SetValue("UseDefault", useDefault)
            key.SetValue("Reply", reply)
            key.SetValue("Reply All", replyAll)
            key.SetValue("Forward", forward)
        End Using
    End Sub

    ''' <summary>The new item that a command shows; its window is closed again.</summary>
    Private Function Answer(ByVal command As String) As Outlook.MailItem
        host.Execute(command)
        ' Assigning to the function's name sets its result; the item is read before close shuts
        ' its window.
        Answer = host.Application.ActiveInspector().CurrentItem
        host.Execute("close")
    End Function

    <Fact>
    Public Sub ToolsButtonOpensTheDialogThatSavesOneFormatPerAction()
        host.Execute("click ""Reply Format Configurator""")
        Assert.True(Box("uceUseDefaultAction").Checked)
        host.Execute("check uceUseDefaultAction")
        host.Execute("check uceAlwaysReplyinHTML")
        ' Checking Plain Text after HTML for Reply leaves only Plain Text checked, so each action
        ' holds at most one format; Reply All is left with none.
        host.Execute("check uceAlwaysReplyinPlainText")
        host.Execute("check uceAlwaysForwardinRichText")
        Assert.False(Box("uceAlwaysReplyinHTML").Checked)
        host.Execute("press Save")
        host.Execute("press Close")
        Assert.Empty(Application.OpenForms.OfType(Of ConfigureComposeInHTML)())
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath)
            ' The saved values follow the checks above: Reply saved as "Text", Reply All as ""
            ' since none is checked, Forward as "RichText", and UseDefault False once unchecked.
            Assert.Equal({"False", "Text", "", "RichText"}, {"UseDefault", "Reply", "Reply All", "Forward"}.Select(Function(n) CStr(key.GetValue(n))))
        End Using
    End Sub

    <Fact>
    Public Sub TheDialogShowsTheSavedChoiceAndTheDefaultActionTurnsTheFormatsOff()
        Save(False, "HTML", "RichText", "Text")
        host.Execute("click ""Reply Format Configurator""")
        ' The nine box names come from three actions by three formats, e.g.
        ' "uceAlwaysReplyAllinRichText"; the saved "Text" for Forward shows as its PlainText box.
        Dim boxes = From action In {"Reply", "ReplyAll", "Forward"} From format In {"HTML", "RichText", "PlainText"} Select "uceAlways" & action & "in" & format
        Assert.Equal({"uceAlwaysReplyinHTML", "uceAlwaysReplyAllinRichText", "uceAlwaysForwardinPlainText"}, boxes.Where(Function(n) Box(n).Checked))
        Assert.False(Box("uceUseDefaultAction").Checked)
        host.Execute("check uceUseDefaultAction")
        ' Checking the default action disables the ugbHTML group, which holds format boxes.
        Assert.False(Dialog().Controls.Find("ugbHTML", True)(0).Enabled)
        host.Execute("press Save")
        ' closeform closes the dialog without its Close button.
        host.Execute("closeform")
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath)
            ' UseDefault becomes True yet Reply still reads HTML, so choosing the default action
            ' keeps the saved formats.
            Assert.Equal({"True", "HTML"}, {"UseDefault", "Reply"}.Select(Function(n) CStr(key.GetValue(n))))
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuHoldsNineItemsThatAnswerInTheirFormat()
        host.Execute("rightclick")
        Dim popup As Office.CommandBarPopup = host.Application.ActiveExplorer().CommandBars("Context Menu").Controls("Reply Format Configurator")
        Dim items = popup.Controls.Cast(Of Office.CommandBarControl)().Select(Function(c) c.Caption & "|" & c.Tag & "|" & c.BeginGroup)
        ' Groups run HTML, Rich Text, Plain Text, with BeginGroup True on the first item of each
        ' group after the first; the tag numbers do not follow that order, 108 to 110 coming
        ' before 105 to 107.
        Assert.Equal({"Reply in HTML|MY_UNIQUE_TAG 102|False", "Reply All in HTML|MY_UNIQUE_TAG 103|False", "Forward in HTML|MY_UNIQUE_TAG 104|False",
                      "Reply in Rich Text|MY_UNIQUE_TAG 108|True", "Reply All in Rich Text|MY_UNIQUE_TAG 109|False", "Forward in Rich Text|MY_UNIQUE_TAG 110|False",
                      "Reply in Plain Text|MY_UNIQUE_TAG 105|True", "Reply All in Plain Text|MY_UNIQUE_TAG 106|False", "Forward in Plain Text|MY_UNIQUE_TAG 107|False"}, items)
        Dim reply As Outlook.MailItem = Answer("click ""Reply All in Rich Text""")
        ' "RE: Hello" shows the reply is built from the selected mail, while its format comes from
        ' the menu item, not from the plain-text original.
        Assert.Equal("RE: Hello", reply.Subject)
        Assert.Equal(Outlook.OlBodyFormat.olFormatRichText, reply.BodyFormat)
        Assert.Equal(Outlook.OlBodyFormat.olFormatHTML, Answer("click ""Forward in HTML""").BodyFormat)
    End Sub

    <Fact>
    Public Sub RepliesTakeTheSavedFormatUnlessTheDefaultActionIsChosen()
        ' Forward is saved as "" so it keeps the original's plain format, while Reply and Reply
        ' All take the saved HTML and Rich Text.
        Save(False, "HTML", "RichText", "")
        Assert.Equal(Outlook.OlBodyFormat.olFormatHTML, Answer("reply").BodyFormat)
        Assert.Equal(Outlook.OlBodyFormat.olFormatRichText, Answer("replyall").BodyFormat)
        Assert.Equal(Outlook.OlBodyFormat.olFormatPlain, Answer("forward").BodyFormat)
        Save(True, "HTML", "RichText", "")
        ' With UseDefault True the saved HTML is ignored and the reply keeps the original's plain
        ' format.
        Assert.Equal(Outlook.OlBodyFormat.olFormatPlain, Answer("reply").BodyFormat)
    End Sub

    <Fact>
    Public Sub RegistrationRefusesEverySerialAndRollsBackOnCancel()
        Using dialogs As New Dialogs(Sub(f)
                                         host.Execute("press Register")
                                         host.Execute("type txtName Jordan")
                                         host.Execute("type txtKey 1234-5678-9ABC")
                                         host.Execute("press Register")
                                         host.Execute("press Cancel")
                                     End Sub)
            ' Yes answers the quit confirmation that Cancel raises.
            dialogs.Answer = DialogResult.Yes
            ' The installer engine calls OnBeforeInstall (Mono's Installer.Install does not).
            Dim installer As New RegistrationForm.InstallerClass
            ' The protected OnBeforeInstall is called through reflection with an empty saved-state
            ' Hashtable; the registration form it opens is then driven by the lambda above.
            installer.GetType().GetMethod("OnBeforeInstall", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(installer, {New Hashtable})
            ' Register with empty fields gives the first message, the typed serial is rejected
            ' with the second, and Cancel asks the third.
            Assert.Equal({"Enter the Mandatory Fields.", "Key is invalid, please try again", "Are you sure do you want to Quit?"}, dialogs.Messages)
        End Using
    End Sub
End Class
