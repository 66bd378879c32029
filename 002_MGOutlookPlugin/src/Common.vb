Imports Office = Microsoft.Office.Core

Imports System
Imports System.IO
Imports System.Web
Imports System.Diagnostics
Imports System.Security.Cryptography

Imports System.Reflection
Imports System.Runtime.InteropServices
''' <summary>
''' Shared helpers for an Outlook add-in. The module keeps the Outlook application and a MAPI helper
''' object that callers store at startup, and every accessor for the active inspector, mail item or
''' folder reads them back. Server calls go through request helpers that return a 2-D array whose
''' row 1 holds the status code, the response body and an OK flag. Rewriter domains and the customer
''' name are cached in module fields after the first OK answer. The send flow runs the version
''' check, then the preferences check, then rewrite detection, before it hands off to MGSendEmail.
''' SetOutlookApp must run before any accessor, and InitDebugFile before any logging.
''' </summary>
Module Common

    ''' <summary>
    ''' Set only through SetOutlookApp; every Get... accessor below dereferences it, so they fail
    ''' until it has been set.
    ''' </summary>
    Private TheOutlookApp As Outlook.Application
    ''' <summary>
    ''' Path read from preferences by InitDebugFile; while it is Nothing, File.Exists returns False
    ''' and debug writes are silently dropped.
    ''' </summary>
    Private MGDebugFileName As String

    Private Const SW_SHOWNORMAL As Long = 1
    Private Const SW_SHOWMINIMIZED As Long = 2

    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" _
    (ByVal hwnd As Long, _
    ByVal lpszOp As String, _
    ByVal lpszFile As String, _
    ByVal lpszParams As String, _
    ByVal LpszDir As String, _
    ByVal FsShowCmd As Long _
    ) As Long

    Declare Function SetSysModalWindow Lib "User" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Compared against column 1 (the status code) of a response array, as MGTestLogin does with
    ''' the seed response.
    ''' </summary>
    Public Const MG_CANT_GET_SEED As String = "900"
    Public Const MG_TIMEOUT_ERROR As String = "901"
    Public Const MG_UNKNOWN_ERROR As String = "902"

    Public MGTimeout As Object = 5
    ''' <summary>
    ''' Becomes True after the first "Compatible" answer, so the optional upgrade prompt appears at
    ''' most once per process.
    ''' </summary>
    Private MGHaveInformedOfNewCompatibleVersion As Object = False

    ''' <summary>
    ''' Cache for GetMGRewriterDomains; stays Nothing until the server answers OK.
    ''' </summary>
    Private MGRewriterDomains() As String = Nothing
    ''' <summary>
    ''' An empty string means "not fetched yet", so a server that returns an empty name is asked
    ''' again on every call.
    ''' </summary>
    Private MGCustomerNameFromMGServer As String = ""


    Public Function GetOutlookApp() As Outlook.Application
        GetOutlookApp = TheOutlookApp
    End Function

    ''' <summary>
    ''' Only stored and handed back here; the module never calls it.
    ''' </summary>
    Private redemptionObj As Interop.SalesGeniusHelperDll.MAPIUtils = Nothing

    Public Function GetRedemptionObj() As Interop.SalesGeniusHelperDll.MAPIUtils

        Return redemptionObj

    End Function

    Public Sub SetRedemptionObj(ByVal theObj As Interop.SalesGeniusHelperDll.MAPIUtils)

        redemptionObj = theObj

    End Sub

    Public Sub SetOutlookApp(ByVal theApp As Outlook.Application)
        TheOutlookApp = theApp
    End Sub

    Public Function GetCurrentInspector() As Outlook.Inspector
        Dim theApp As Outlook.Application = GetOutlookApp()
        GetCurrentInspector = theApp.ActiveInspector
    End Function

    Public Function GetCurrentMailItem() As Outlook.MailItem
        Dim theApp As Outlook.Application = GetOutlookApp()
        ' Requires an open inspector whose current item is a mail item; ActiveInspector is Nothing
        ' when no inspector window is open.
        GetCurrentMailItem = theApp.ActiveInspector.CurrentItem
    End Function

    Public Function GetCurrentFolder() As Outlook.MAPIFolder

        Dim theMailItem As Outlook.MailItem = GetCurrentMailItem()
        Dim theFolder As Outlook.MAPIFolder = theMailItem.Parent
        theMailItem = MyReleaseComObject(theMailItem)
        Return theFolder

    End Function

    Public Function GetFolderNameOfCurrentMailItem() As String

        Dim theMailItem As Outlook.MailItem = GetCurrentMailItem()
        Dim theFolder As Outlook.MAPIFolder = theMailItem.Parent
        Dim folderName As String = theFolder.Name
        theFolder = MyReleaseComObject(theFolder)
        theMailItem = MyReleaseComObject(theMailItem)
        Return folderName

    End Function

    ''' <summary>
    ''' The argument is untyped, so HttpUtility.UrlEncode chooses its overload at run time; every
    ''' server query string here passes user data through this.
    ''' </summary>
    Public Function MyUrlEncode(ByVal data) As Object
        MyUrlEncode = HttpUtility.UrlEncode(data)
    End Function

    Public Function HasMailItemBeenGurlified(ByVal mailItem As Outlook.MailItem) As Boolean

        ' If the security check reports denied access, the object-model warnings are switched off
        ' only while the body is read, and the Finally block turns them back on.
        Dim osm As New ObroVik.Outlook.SecurityManager
        Dim checkResult As ObroVik.Outlook.OSMResult = osm.Check(ObroVik.Outlook.OSMWarningKind.Send)
        If checkResult = ObroVik.Outlook.OSMResult.ra_Denied Then
            osm.DisableOOMWarnings = True
        End If

        Try
            ' Lower-casing the body matches the lower-cased domain list, so the test ignores case.
            Dim HTML As String = mailItem.HTMLBody.ToLower()
            Dim domains() As String = GetMGRewriterDomains()
            Dim domain As String
            For Each domain In domains
                ' Empty entries, such as those from a trailing comma, are skipped. A nonzero InStr
                ' position counts as a match.
                If domain <> "" And InStr(HTML, domain) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As System.Exception
            ' Do nothing
        Finally
            If checkResult = ObroVik.Outlook.OSMResult.ra_Denied Then
                osm.DisableOOMWarnings = False
            End If
        End Try

    End Function

    Public Function HasCurrentMailItemBeenGurlified() As Boolean

        Dim theMailItem As Outlook.MailItem = GetCurrentMailItem()
        Dim retVal As Object = HasMailItemBeenGurlified(theMailItem)
        theMailItem = MyReleaseComObject(theMailItem)
        Return retVal

    End Function

    Public Function GetCurrentExlorer() As Outlook.Explorer
        Dim theApp As Outlook.Application = GetOutlookApp()
        GetCurrentExlorer = theApp.ActiveExplorer
    End Function

    Public Function GetCurrentMAPISession() As Outlook.NameSpace
        Dim theApp As Outlook.Application = GetOutlookApp()
        GetCurrentMAPISession = theApp.Session
    End Function

    Public Function GetMGBlowfishValue(ByVal encryptThis As String) As String

        ' Returns the body column (1,2) only when the OK flag in column (1,3) is "OK"; otherwise
        ' it returns an empty string.
        Dim retVal As Array = SimpleHTTPRequest("GET", "fn=encryptBlowfishValue&value=" & MyUrlEncode(encryptThis), True)
        If retVal(1, 3) = "OK" Then
            Return retVal(1, 2)
        Else
            Return ""
        End If

    End Function

    Public Function GetMGRewriterDomains() As String()
        ' Only an OK answer fills the cache, so a failed fetch is retried on the next call and
        ' this may return Nothing.
        If MGRewriterDomains Is Nothing Then
            Dim response As Array = SimpleHTTPRequest("GET", "fn=getRewriterDomains", True)
            If response(1, 3) = "OK" Then
                Dim rewriterDomainsCSV As String = response(1, 2)
                MGRewriterDomains = Split(rewriterDomainsCSV.ToLower, ",")
            End If
        End If
        Return MGRewriterDomains
    End Function

    Public Function GetCustomerNameFromMGServer() As String
        If MGCustomerNameFromMGServer = "" Then
            Dim response As Array = StandardHTTPRequest("GET", "fn=getCustomerName", True)
            If response(1, 3) = "OK" Then
                MGCustomerNameFromMGServer = response(1, 2)
            End If
        End If
        Return MGCustomerNameFromMGServer
    End Function

    ''' <summary>
    ''' Returns 0 when the server reports "Incompatible", -1 for any answer other than "OK",
    ''' "Compatible" or "Incompatible", and 1 otherwise. The startUp and checkVersion requests
    ''' differ only in the fn parameter.
    ''' </summary>
    Public Function CheckMGVersion(ByVal atStartup As Boolean)

        Dim retVal As Integer = 1
        Dim fn As String
        If atStartup Then
            fn = "startUp"
        Else
            fn = "checkVersion"
        End If


        Dim currentVersion As String = Assembly.GetExecutingAssembly().GetName().Version.ToString(4)
        Dim response As Array = SimpleHTTPRequest("GET", "fn=" + fn + "&curVersion=" + currentVersion, True)

        ' The decision uses the body column (1,2), not the OK flag.
        If response(1, 2) = "Incompatible" Then
            retVal = 0
            HandleIncompatiblePluginUserMessages()


        ElseIf response(1, 2) = "Compatible" And Not MGHaveInformedOfNewCompatibleVersion Then
            retVal = 1
            MGHaveInformedOfNewCompatibleVersion = True
            Dim retButton As String = MGMessageBox("There is a newer version of the SalesGenius Outlook plug-in available. Would you like to download it now?" & vbCrLf & vbCrLf & "(Clicking 'Yes' will take you to a web page where you can download the latest version.)", "YesNo", "Info")
            If retButton = "Yes" Then
                OpenOutlookHelpPage("Outlook.Plugin.Upgrade")
            Else
                ' do nothing
            End If
        ElseIf response(1, 2) <> "OK" And response(1, 2) <> "Compatible" Then
            retVal = -1
            Dim baseUrl As String = GetBaseUrl("server")
            MGErrorBox("Invalid response from the SalesGenius server " & baseUrl & "." & vbCrLf & vbCrLf & "Check your network connection and try again.")
        End If

        Return retVal

    End Function

    Public Sub HandleIncompatiblePluginUserMessages()

        Dim currentVersion As String = Assembly.GetExecutingAssembly().GetName().Version.ToString(4)

        Dim retButton As String
        Dim dotLoc As Integer = InStr(currentVersion, ".")
        Dim tempPart1 As String = Left(currentVersion, dotLoc)
        currentVersion = Mid(currentVersion, dotLoc + 1)
        Dim tempPart2 As String = currentVersion.Replace(".", "")
        currentVersion = tempPart1 + tempPart2


        retButton = MGMessageBox("Your SalesGenius Outlook plug-in (v" & currentVersion & ") is out of date and must be upgraded before it can be used." & vbCrLf & "Would you like to download the latest version now?" & vbCrLf & vbCrLf & "(Clicking 'Yes' will take you to a web page where you can download the latest version.)", "YesNo", "Info")

        If retButton = "Yes" Then
            OpenOutlookHelpPage("Outlook.Plugin.Upgrade")
        Else
            ' do nothing
        End If

    End Sub

    Public Function MGTestLogin(ByVal userName As String, ByVal userPassword As String) As Array

        ' A seed failure is passed back unchanged, so callers see MG_CANT_GET_SEED in column
        ' (1,1).
        Dim seedResp As Array = GetSeed()
        If seedResp(1, 1) = Common.MG_CANT_GET_SEED Then
            Return seedResp
        End If

        ' The password is hashed twice as MD5(seed & MD5(password)), and only that value and the
        ' seed are sent.
        Dim userPasswordMD5 As String = CreateMD5Password(seedResp(1, 2) & CreateMD5Password(userPassword))
        Dim pluginVer As String = Assembly.GetExecutingAssembly().GetName().Version.ToString(4)
        Return StandardHTTPRequest("GET", "fn=testLogin&userName=" & MyUrlEncode(userName) & "&userPasswordMD5=" & userPasswordMD5 & "&seed=" & MyUrlEncode(seedResp(1, 2)), True)
    End Function

    Function CreateMD5Password(ByVal data As String) As String

        ' Returns the MD5 digest as an uppercase hex string.
        Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(data, "MD5")

    End Function

    Public Sub OpenMGPreferencesPanel()

        ' An incompatible plug-in normally blocks the panel. Holding exactly Ctrl+Shift, with no
        ' other modifier, still opens it. A -1 result does not block.
        Dim retVal As Integer = CheckMGVersion(False)
        If retVal = 0 Then
            If Control.ModifierKeys <> (Keys.Control Or Keys.Shift) Then
                Return

            End If

        End If

        ' MGMessageBox resets the cursor, so the wait cursor is set again after the version check.
        WaitCursor()
        Dim prefsPanel As New MGPreferencesDialog()
        prefsPanel.ShowDialog()
        prefsPanel.Dispose()
        prefsPanel = Nothing

    End Sub

    Public Function MGErrorBox(ByVal [Message] As String, Optional ByVal response As Array = Nothing) As String

        ' Each error is shown, logged and reported to the server through sendToServer. When a
        ' response array is given, its three columns are also logged but not sent.
        MGMessageBox([Message], , "Error")
        WriteToDebugFile([Message], True)
        If response IsNot Nothing Then
            Dim responseStr As String
            responseStr = "Response:" & vbCrLf & "  Status Code: " & response(1, 1) & vbCrLf & "  Response HTML: " & response(1, 2) & vbCrLf & "  isOK: " & response(1, 3) & vbCrLf
            WriteToDebugFile(responseStr)
        End If

    End Function

    Public Function MGMessageBox([Message] As String, Optional [Buttons] As String = "OK", _
                                  Optional [Icon] As String = "Info", _
                                  Optional [Caption] As String = "SalesGenius") As String


        ' Restores the normal cursor so a wait cursor set earlier does not stay over the dialog.
        DefaultCursor()

        Dim [ButtonsVal] As Integer = 0
        ' The numbers are the MessageBoxButtons values. For example, "YesNo" gives 4, and that
        ' dialog returns "Yes" or "No". Unknown names fall back to a single OK button.
        Select Case [Buttons]
            Case "AbortRetryIgnore"
                [ButtonsVal] = 2
            Case "OK"
                [ButtonsVal] = 0
            Case "OKCancel"
                [ButtonsVal] = 1
            Case "RetryCancel"
                [ButtonsVal] = 5
            Case "YesNo"
                [ButtonsVal] = 4
            Case "YesNoCancel"
                [ButtonsVal] = 3
            Case Else
                [ButtonsVal] = 0
        End Select

        Dim [IconVal] As Integer = 0
        ' The numbers are the MessageBoxIcon values; "Error" and "Stop" share 16, and unknown
        ' names show no icon.
        Select Case [Icon]
            Case "Error"
                [IconVal] = 16
            Case "Warning"
                [IconVal] = 48
            Case "Info", "Information"
                [IconVal] = 64
            Case "Stop"
                [IconVal] = 16
            Case "Question"
                [IconVal] = 32
            Case Else
                [IconVal] = 0
        End Select

        Dim msgRetVal As DialogResult = MessageBox.Show([Message], [Caption], CType([ButtonsVal], MessageBoxButtons), CType([IconVal], MessageBoxIcon))
        Dim response As String

        ' Turns the DialogResult back into the same string vocabulary that callers pass in, so
        ' they compare against "Yes", "OK" and the like.
        Select Case msgRetVal
            Case DialogResult.Abort
                response = "Abort"
            Case DialogResult.Cancel
                response = "Cancel"
            Case DialogResult.Ignore
                response = "Ignore"
            Case DialogResult.No
                response = "No"
            Case DialogResult.None
                response = "None"
            Case DialogResult.OK
                response = "OK"
            Case DialogResult.Retry
                response = "Retry"
            Case DialogResult.Yes
                response = "Yes"
        End Select

        MGMessageBox = response

    End Function
    ''' <summary>
    ''' Launches the default system browser passing a specific URL
    ''' </summary>
    Public Sub OpenBrowser(ByVal url As String, Optional ByVal visible As Boolean = True)

        Dim proc As New Process

        proc.StartInfo.FileName = url
        ' Shell execution makes the URL open in whatever handler is registered for it, normally
        ' the default browser.
        proc.StartInfo.UseShellExecute = True
        proc.StartInfo.RedirectStandardOutput = False
        proc.Start()

    End Sub
    ''' <summary>
    ''' Opens a specific page of the knowledge base on the default browser
    ''' redirecting through SG servers
    ''' </summary>
    ''' <param name="redirectTo">Specified Page to redirect to</param>
    Public Function OpenOutlookHelpPage(ByVal redirectTo As String)
        ' redirectTo is appended without URL encoding, so it should be a plain token such as
        ' "Outlook.Plugin.Upgrade".
        OpenBrowser(HTTPRequests.GetBaseUrl("outlook/v1/redirect.php") & "?to=" & redirectTo)
    End Function


    Public Sub LaunchMGClient()
        Dim clientInfo As String = HTTPRequests.GetBaseUrl("client/launchClient.php")
        OpenBrowser(clientInfo, False)
    End Sub

    Public Sub WaitCursor()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Public Sub DefaultCursor()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Public Function MyReleaseComObject(ByVal obj As Object) As Object

        ' Returns Nothing whatever is passed; callers assign the result back to their variable to
        ' clear their local reference.
        Return Nothing

    End Function

    '#####################################################################################
    '### Code for the creation of the Debug File
    '#####################################################################################

    Public Function InitDebugFile()
        Dim mgPrefs As New MGPreferences
        MGDebugFileName = mgPrefs.GetDebugFile()
        mgPrefs = Nothing

        ' Keeps the log bounded. When it holds more than 200000 characters, only the tail is
        ' rewritten under a truncation banner.
        If System.IO.File.Exists(MGDebugFileName) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(MGDebugFileName)
            Dim readText As String = sr.ReadToEnd
            sr.Close()
            Dim length As Long = readText.Length
            If length > 200000 Then
                ' Mid is 1-based, so this keeps 200001 characters. For example, a length of 250000
                ' starts at character 50000 and keeps characters 50000 to 250000.
                readText = Mid(readText, length - 200000)

                ' A StreamWriter opened without the append flag overwrites the file, replacing the
                ' old contents with the banner and the tail.
                Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(MGDebugFileName)
                sw.WriteLine("*** Truncated file at " & Date.Now & " ***")
                sw.WriteLine()
                sw.WriteLine(readText)

                sw.Close()
            End If
        End If

        ' AppendText creates the file if it is missing, so after this call the file exists and
        ' WriteToDebugFile can write to it.
        Dim sw2 As System.IO.StreamWriter = File.AppendText(MGDebugFileName)
        sw2.WriteLine("*** Startup at " & Date.Now & " ***")
        sw2.WriteLine()
        sw2.Flush()
        sw2.Close()

    End Function

    Public Sub WriteToDebugFile(ByVal msg As String, Optional ByVal sendToServer As Boolean = False, Optional ByVal wantBlankLine As Boolean = True)
        If System.IO.File.Exists(MGDebugFileName) Then

            Dim sw As System.IO.StreamWriter = File.AppendText(MGDebugFileName)
            sw.WriteLine(msg)
            If wantBlankLine Then
                sw.WriteLine()
            End If
            sw.Flush()
            sw.Close()
        End If
        ' Reporting to the server happens even when there is no local debug file.
        If sendToServer Then
            SendErrorReportToMG(msg)
        End If
    End Sub

    Public Function d(ByVal msg)
        ' Writes without the trailing blank line, for compact trace output.
        WriteToDebugFile(msg, False, False)
    End Function

    Public Function SendErrorReportToMG(ByVal msg As String)
        StandardHTTPRequest("POST", "fn=reportError&data=" & MyUrlEncode(msg), True)
    End Function

    Public Function SendDebugFileToMG(ByVal userName, ByVal userPassword) As Boolean

        If System.IO.File.Exists(MGDebugFileName) Then
            WaitCursor()
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(MGDebugFileName)
            Dim fileAsStr As String = sr.ReadToEnd()
            sr.Close()
            sr = Nothing

            ' The whole log is sent URL-encoded in a single POST.
            Dim postData As String = "fn=sendDebugData&data=" & MyUrlEncode(fileAsStr)
            Dim response As Array = StandardHTTPRequest("POST", postData, False)
            Dim httpStatus As String = response(1, 2)
            response = Nothing
            ' Success is judged by the body column (1,2) being "OK", not by the OK flag.
            If httpStatus <> "OK" Then
                Return False
            End If

            Return True
        Else
            MGMessageBox("An error occurred: the debug file " & MGDebugFileName & " does not exist.", , "Error")
            Return False
        End If
    End Function

    '#####################################################################################

    Public Sub SendMGEmail(ByVal isTestEmail As Boolean)

        WaitCursor()

        ' A result of 0 (incompatible) stops the send, while -1 lets it continue.
        Dim retVal As Integer = CheckMGVersion(False)
        If retVal = 0 Then
            Return
        End If

        Dim mgPrefs As New MGPreferences
        mgPrefs.ReadPreferences()

        Dim prefsComplete As Boolean = mgPrefs.PrefsComplete()
        mgPrefs = Nothing

        ' Without complete account preferences, the user is sent to the preferences panel and the
        ' send is abandoned; the user must start it again.
        If Not prefsComplete Then
            MGMessageBox("You must enter your SalesGenius account information before you can ""Send with SalesGenius"".")
            OpenMGPreferencesPanel()
            Return
        End If

        Dim folderName As String = GetFolderNameOfCurrentMailItem()
        ' A mail that already contains rewriter links is never processed again. The message only
        ' depends on whether it sits in "Sent Items".
        If HasCurrentMailItemBeenGurlified() Then
            If folderName <> "Sent Items" Then
                MGMessageBox("This e-mail was generated by SalesGenius.  Use the Outlook 'Send' button to send this e-mail now.")
            Else
                MGMessageBox("This e-mail was generated by SalesGenius and cannot be sent again." & vbCrLf & vbCrLf & "Please close this e-mail and start a new one.")
            End If
            Return
        End If

        Dim sge As MGSendEmail = New MGSendEmail()

        ' Earlier message boxes may have reset the cursor, so the wait cursor is set again before
        ' the send starts.
        WaitCursor()

        If isTestEmail Then
            sge.SendEmail(True)
        Else
            sge.SendEmail(False)
        End If

        sge = Nothing

        ' MGSendEmail may not restore the cursor itself, so the normal cursor is put back once the
        ' send returns.
        DefaultCursor()

    End Sub

End Module
