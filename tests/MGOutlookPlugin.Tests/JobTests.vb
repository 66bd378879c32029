Imports Microsoft.Office.Interop.Outlook
Imports MGOutlookPlugin

''' <summary>Each job of the add-in, from its button in the stand-in Outlook to its result.</summary>
Public Class JobTests
    ''' <summary>
    ''' A complete page with one external link; the send tests check that this link is replaced by
    ''' one under ServerUrl &amp; "t/" and that the head survives.
    ''' </summary>
    Private Const Offer As String = "<html><head><title>Offer</title></head><body><p>See <a href=""http://www.example.com/offer"">our offer</a></p></body></html>"

    <Fact>
    Public Sub PreferencesTestTheLoginAndSaveIt()
        ' Empty login and password, so the Preferences dialog must supply both before Test Login.
        Prefs("", "")
        Dim log As String = Run("click SalesGenius Preferences", "type FieldMGLogin tester@example.com", "type FieldMGPassword secret",
                                "press Test Login", "forms", "press OK", "press OK")
        Assert.Contains("Login to SalesGenius was successful.", log)
        Dim p As New MGPreferences()
        p.ReadPreferences()
        Assert.Equal("tester@example.com", p.MGLogin)
        Assert.Equal("secret", p.MGPassword)
        ' A successful test login is also recorded in MGHaveEverLoggedIn and written to the
        ' preferences file read back here.
        Assert.True(p.MGHaveEverLoggedIn)
    End Sub

    <Fact>
    Public Sub PreferencesSendTheDebugFileAndChooseTheServer()
        Prefs()
        ' RadioButton3 selects the staging server, as the asserts show; pressing Cancel on
        ' Preferences afterwards still leaves the Server Prefs choices saved.
        Dim log As String = Run("click SalesGenius Preferences", "press Send Debug", "forms", "press OK",
                                "press Server Prefs", "check RadioButton3", "type TextBox1 staging", "press OK", "press Cancel")
        Assert.Contains("Your debug file was successfully sent to SalesGenius.", log)
        ' The server's data file gains a sendDebugData entry for the debug file sent.
        Assert.Contains("<Kind>sendDebugData</Kind>", ServerData())
        Dim p As New MGPreferences()
        p.ReadPreferences()
        Assert.True(p.MGDebugUseStagingServer)
        Assert.False(p.MGDebugUseAppServer)
        Assert.Equal("staging", p.MGDebugPhpServerAccount)
    End Sub

    <Fact>
    Public Sub LoginAsksTheServerForSeedAndValueAndOpensTheRedirect()
        Prefs()
        Run("click Login to SalesGenius")
        Dim debug As String = DebugFile()
        Assert.Contains("fn=encryptBlowfishValue", debug)
        ' The debug file logs each server call; the login name is URL-encoded in the redirect, so
        ' "@" appears as %40.
        Assert.Contains(ServerUrl & "outlook/v1/entryPoint.php?fn=loginRedirect&curVersion=1.0.0.0&userName=tester%40example.com", debug)
    End Sub

    <Fact>
    Public Sub SendMakesOneMailPerRecipientWithTheServersBody()
        Prefs()
        ' Addresses are unique per run because the server's data file lasts across runs and is
        ' searched for this run's recipient.
        Dim ann As String = Unique("ann"), bob As String = Unique("bob"), carl As String = Unique("carl")
        ' Team holds the contact Ann Lee and bob; with carl added, the To line expands to three
        ' recipients, hence three sent mails.
        Run("contact FirstName=Ann LastName=Lee Email1Address=" & ann & " CompanyName=Acme", "distlist Team ""Ann Lee"" " & bob,
            NewMail("Team; " & carl, "Offer", Offer.Replace("our offer", "our offer for Zoë")), "click Send With SalesGenius")
        Dim sent As Items = Folder(OlDefaultFolders.olFolderSentMail)
        Assert.Equal(3, sent.Count)
        For Each mail As MailItem In sent
            Assert.Contains(ServerUrl & "t/", mail.HTMLBody)
            Assert.DoesNotContain("www.example.com", mail.HTMLBody)
            ' The non-ASCII text in the body reaches each sent mail unchanged.
            Assert.Contains("our offer for Zoë", mail.HTMLBody)
        Next
        ' An empty Drafts folder shows the original draft is not kept after a real send.
        Assert.Equal(0, Folder(OlDefaultFolders.olFolderDrafts).Count)
        ' The server's record for ann carries the contact's full name; line endings are made LF
        ' first so the match holds either way.
        Assert.Contains(ann & "</Email>" & vbLf & "          <FullName>Ann Lee</FullName>", ServerData().Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub SendTestMailGoesToTheUserAndLeavesTheDraft()
        Prefs()
        Run(NewMail(Unique("ann"), "Hello", Offer), "click Send A SalesGenius Test E-mail")
        Dim mail As MailItem = Folder(OlDefaultFolders.olFolderSentMail).Item(1)
        Assert.Equal("Hello (SalesGenius test e-mail)", mail.Subject)
        Assert.Equal("tester@example.com", mail.To)
        Assert.StartsWith("<html><head><title>Offer</title></head><body>", mail.HTMLBody)
        Assert.Contains(ServerUrl & "t/", mail.HTMLBody)
        ' The test mail goes to the login address with a suffixed subject, while the draft stays
        ' in Drafts.
        Assert.Equal(1, Folder(OlDefaultFolders.olFolderDrafts).Count)
    End Sub

    ''' <summary>
    ''' Help opens its page through the shell, which Mono cannot do here: the failure is the error
    ''' that the framework reports and that goes to the debug file and the server.
    ''' </summary>
    <Fact>
    Public Sub StartupWritesTheDebugFileAndHelpsErrorGoesToTheServer()
        Prefs()
        ' Split gives one more piece than the number of reportError entries; only an increase is
        ' checked, so earlier entries do not matter.
        Dim reports As Integer = Split(ServerData(), "<Kind>reportError</Kind>").Length
        Run("click SalesGenius Plug-in Help")
        Dim debug As String = DebugFile()
        Assert.StartsWith("*** Startup at ", debug)
        Assert.Contains("SalesGenius plug-in exception thrown:" & vbCrLf & "Message = Cannot find the specified file", debug)
        Assert.True(Split(ServerData(), "<Kind>reportError</Kind>").Length > reports)
    End Sub

    <Fact>
    Public Sub UnregisterDeletesThePreferencesFiles()
        Prefs()
        Run()
        Dim p As New MGPreferences()
        Assert.True(File.Exists(p.GetDebugFile()))
        ' No commands, just the --unregister option passed to the host.
        Host(New String() {}, "--unregister")
        Assert.False(File.Exists(p.GetDebugFile()))
        p.ReadPreferences()
        ' After unregistering, ReadPreferences finds no file and the login reads as empty.
        Assert.Equal("", p.MGLogin)
    End Sub
End Class
