Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports Xunit
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports AddinModule = AttachAutoSaver.AddinModule

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' AttachAutoSaver as the Outlook stand-in loads it: each test starts Outlook with the add-in
''' registered, and the mails it adds carry one attachment, report.txt.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    Private host As OfficeHost.Host
    Private ReadOnly log As New StringWriter
    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, so saved attachments and
    ''' report.txt never collide between tests; Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "aas-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The save directory ends with a separator, as a Pair's savePath must, so the tests can build
    ''' file paths as saveDir &amp; "report.txt" with no Path.Combine.
    ''' </summary>
    Private ReadOnly saveDir As String = Path.Combine(work, "saved") & Path.DirectorySeparatorChar
    Private ReadOnly report As String = Path.Combine(work, "report.txt")
    ''' <summary>
    ''' pref.bin lies beside the add-in assembly and is shared by every test, which is why the
    ''' constructor and Dispose both delete it and the assembly turns off parallel test runs.
    ''' </summary>
    Private ReadOnly prefBin As String = Path.Combine(Path.GetDirectoryName(GetType(AddinModule).Assembly.Location), "pref.bin")

    Public Sub New()
        Directory.CreateDirectory(saveDir)
        File.WriteAllText(report, "quarterly figures")
        ' With pref.bin gone, a test that passes no pairs to StartOutlook starts with no watched
        ' folders, whatever an earlier test left behind.
        File.Delete(prefBin)
        ' The host gets this test's work folder through OFFICEHOST_DATA, which must be set before
        ' StartOutlookWith runs.
        Environment.SetEnvironmentVariable("OFFICEHOST_DATA", work)
        OfficeHost.Host.Out = log
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' host stays Nothing in tests that never start Outlook, such as the file-name test, so
        ' only a started host is quit and unregistered.
        If host IsNot Nothing Then QuitOutlook(host, GetType(AddinModule))
        File.Delete(prefBin)
        Directory.Delete(work, True)
    End Sub

    ''' <summary>Starts Outlook; pairs (folder path, save path, ...) are put in pref.bin first.</summary>
    Private Sub StartOutlook(ByVal ParamArray pairs As String())
        ' With no pairs, no pref.bin is written and the add-in loads whatever file is there: none
        ' after the constructor, or the one the previous session wrote, which Restart relies on.
        If pairs.Length > 0 Then
            Dim holder As New Global.AttachAutoSaver.PairHolder
            ' Arguments are taken two at a time, folder path then save path, so the count must be
            ' even or pairs(i + 1) runs past the end.
            For i As Integer = 0 To pairs.Length - 1 Step 2
                holder.pairs.Add(New Global.AttachAutoSaver.Pair With {.olFolderPath = pairs(i), .savePath = pairs(i + 1)})
            Next
            Using stream As New FileStream(prefBin, FileMode.Create)
                ' The holder is written with BinaryFormatter in the PairHolder and Pair shape the
                ' add-in reads at startup, so these pairs are exactly what it watches.
                Call New BinaryFormatter().Serialize(stream, holder)
            End Using
        End If
        host = StartOutlookWith(GetType(AddinModule), "AttachAutoSaver.AddinModule")
    End Sub

    Private Sub Restart()
        ' Quitting lets the add-in write pref.bin at shutdown; StartOutlook with no pairs then
        ' leaves that file for the next session to load.
        host.Quit()
        StartOutlook()
    End Sub

    Private Function Arrive() As Outlook.MailItem
        host.Execute("mail Inbox subject=Orders attach=" & report)
        Dim items As Outlook.Items = host.Application.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items
        ' Items is 1-based, so Item(Count) is the last item; this takes the mail just added to be
        ' appended at the end of the Inbox.
        Return items.Item(items.Count)
    End Function

    Private Function Attachments(ByVal mail As Outlook.MailItem) As String()
        ' Each attachment becomes "Type:DisplayName", for example "olByValue:report.txt" while
        ' untouched, or "olEmbeddeditem:Reference to report(1).txt in " & saveDir once the add-in
        ' has saved and replaced it.
        Return mail.Attachments.Cast(Of Outlook.Attachment)().Select(Function(a) a.Type.ToString() & ":" & a.DisplayName).ToArray()
    End Function

    <Fact>
    Public Sub PreferencesAddsAWatchedFolderAndSavesItsMailNow()
        StartOutlook()
        Arrive()
        ' The Preferences form is modal, so Dialogs hands it to this lambda outside its tick; the
        ' timer keeps answering the message box that Save Existing Now shows.
        Using dialogs As New Dialogs(Sub(f)
                                         host.Execute("type txtFolderPath Personal Folders\Inbox")
                                         host.Execute("type txtSavePath " & saveDir)
                                         host.Execute("press Add")
                                         host.Execute("press ""Save Existing Now""")
                                         host.Execute("press Close")
                                     End Sub)
            host.Execute("click Preferences...")
            ' Exactly one message: the mail that arrived before the pair existed is saved once, by
            ' ManualInvoke.
            Assert.Equal({"1 attachment(s) saved to " & saveDir}, dialogs.Messages)
        End Using
        Assert.True(File.Exists(saveDir & "report.txt"))
        ' Now that the pair is watched, the next arrival is saved on its own; report.txt is
        ' already taken, so the free name counts up to report(1).txt.
        Dim mail As Outlook.MailItem = Arrive()
        Assert.Equal("quarterly figures", File.ReadAllText(saveDir & "report(1).txt"))
        Assert.Equal({"olEmbeddeditem:Reference to report(1).txt in " & saveDir}, Attachments(mail))
    End Sub

    <Fact>
    Public Sub ArrivingMailHasItsAttachmentSavedUnderAFreeNameAndReferenced()
        StartOutlook("Personal Folders\Inbox", saveDir)
        ' Both report.txt and report(1).txt are taken, so the arriving attachment must go to
        ' report(2).txt.
        File.WriteAllText(saveDir & "report.txt", "older")
        File.WriteAllText(saveDir & "report(1).txt", "older")
        Dim mail As Outlook.MailItem = Arrive()
        Assert.Equal("quarterly figures", File.ReadAllText(saveDir & "report(2).txt"))
        Assert.Equal({"olEmbeddeditem:Reference to report(2).txt in " & saveDir}, Attachments(mail))
    End Sub

    <Fact>
    Public Sub DisableLeavesNewMailAloneUntilEnabledAgain()
        StartOutlook("Personal Folders\Inbox", saveDir)
        ' The menu item's caption flips between Disable and Enable, which is why the later click
        ' names Enable.
        host.Execute("click ""Select to Disable AutoSave""")
        Dim mail As Outlook.MailItem = Arrive()
        ' While disabled, the attachment stays by value and nothing is written to the save
        ' directory.
        Assert.Equal({"olByValue:report.txt"}, Attachments(mail))
        Assert.Empty(Directory.GetFiles(saveDir))
        host.Execute("click ""Select to Enable AutoSave""")
        Arrive()
        Assert.True(File.Exists(saveDir & "report.txt"))
    End Sub

    <Fact>
    Public Sub PairsLastFromOneSessionToTheNext()
        StartOutlook("Personal Folders\Inbox", saveDir)
        ' pref.bin is removed while Outlook runs, so finding it again after Restart shows the
        ' add-in writes it at shutdown from the pairs it holds in memory.
        File.Delete(prefBin)
        Restart()
        Assert.True(File.Exists(prefBin))
        Arrive()
        Assert.True(File.Exists(saveDir & "report.txt"))
    End Sub

    <Fact>
    Public Sub AFolderThatDoesNotExistIsReportedAndNotWatched()
        ' Dialogs exists before Outlook starts, so it catches the warning that the add-in shows
        ' during startup.
        Using dialogs As New Dialogs()
            StartOutlook("Personal Folders\Nowhere", saveDir, "Personal Folders\Inbox", saveDir)
            ' The reported path ends with a backslash; the bad pair is skipped while the Inbox
            ' pair after it is still watched.
            Assert.Contains("Attachment Auto Saver can not find the Outlook folder: Personal Folders\Nowhere\", dialogs.Messages)
        End Using
        Arrive()
        Assert.True(File.Exists(saveDir & "report.txt"))
    End Sub

    <Fact>
    Public Sub FolderPathsResolveFromTheTopFolderDown()
        StartOutlook()
        host.Execute("folder Inbox\Orders")
        Dim folder As Outlook.MAPIFolder = Nothing
        ' The path is split on "\" with the first segment a top-level folder, so Personal
        ' Folders\Inbox\Orders resolves to the folder whose FolderPath is "\\Personal
        ' Folders\Inbox\Orders".
        AddinModule.GetFolderFromFullPath("Personal Folders\Inbox\Orders", folder)
        Assert.Equal("\\Personal Folders\Inbox\Orders", folder.FolderPath)
    End Sub

    <Fact>
    Public Sub FreeFileNamesCountUpFromTheOriginalName()
        ' No Outlook is started here: GenerateSaveFileName only checks the directory, returning
        ' the name unchanged while it is free.
        Assert.Equal("report.txt", AddinModule.GenerateSaveFileName(saveDir, "report.txt"))
        File.WriteAllText(saveDir & "report.txt", "")
        File.WriteAllText(saveDir & "report(1).txt", "")
        Assert.Equal("report(2).txt", AddinModule.GenerateSaveFileName(saveDir, "report.txt"))
    End Sub
End Class
