Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Threading
Imports System.Web.HttpUtility

Public Class MGSendEmail
    ''' <summary>
    ''' Row 1 holds the sender address in column 1 and the sender name in column 2.
    ''' </summary>
    Private MGFromEmail As Object(,) = New Object(1, 2) {}
    ''' <summary>
    ''' Row 0 column 1 holds the recipient count, or -1 after a reported failure. Rows 1..count hold
    ''' one recipient each in the column order filled by LookupContactByEmail.
    ''' </summary>
    Private MGToEmails As Object(,) = New Object(10000, 7) {}
    Private MGSubject As String
    Private MGHtmlBody As String
    Private MGTextBody As String
    ''' <summary>
    ''' Row 0 column 1 holds the link count, 0 for none or -99 when a link is already rewritten.
    ''' Rows hold the raw match in column 1 and the bare URL in column 2.
    ''' </summary>
    Private MGUrls As Object(,) = New Object(1000, 2) {}
    Private MGPhishing As Object(,) = New Object(1000, 2) {}
    Private MGIsTestEmail As Boolean
    Private RequestCancel As Boolean = False
    Private TheProgressDialog As MGProgressDialog = Nothing
    Private TheProgressDialogLoc As Point
    Private sharedMyPrefs As New MGPreferences


    Public Sub New()
        sharedMyPrefs.ReadPreferences()
    End Sub

    ''' <summary>
    ''' Only sets a flag. The send acts on it at its next check, so the current step finishes
    ''' first.
    ''' </summary>
    Private Sub CancelProcess()
        WaitCursor()
        RequestCancel = True
    End Sub

    Private Sub ProgressDialogInit()
        Dim diag As New MGProgressDialog
        diag.SetCaller(Me)
        diag.TopMessage.Text = ""
        diag.ProgressBar1.Minimum = 0
        diag.ProgressBar1.Maximum = 100
        diag.ProgressBar1.Value = 0
        TheProgressDialog = diag
    End Sub

    Private Sub ProgressDialogUpdate(ByVal msg As String, ByVal value As Integer)
        If TheProgressDialog IsNot Nothing Then
            TheProgressDialog.BottomMessage.Text = msg
            TheProgressDialog.ProgressBar1.Value = value
            TheProgressDialog.Refresh()
        End If
    End Sub

    Private Sub ProgressDialogDone()
        If TheProgressDialog IsNot Nothing Then
            TheProgressDialog.Close()
            TheProgressDialog = Nothing
        End If
    End Sub

    Private Sub ProgressDialogHide()
        If TheProgressDialog IsNot Nothing Then
            TheProgressDialog.Visible = False
            Thread.Sleep(10)
        End If
    End Sub

    Private Sub ProgressDialogShow()
        If TheProgressDialog IsNot Nothing Then
            TheProgressDialog.BringToFront()
            Thread.Sleep(1)
        End If
    End Sub

    Public Sub SendEmail(ByVal isTestEmail As Boolean)
        ProgressDialogInit()

        MGIsTestEmail = isTestEmail

        'Get information about the current email
        ' Will put result in MGFromEmail, MGToEmails, MGSubject, MGHtmlBody, MGTextBody, and MGUrls
        Dim res As Boolean = GetCurrentEmailInfo()
        If res = False Then
            ProgressDialogDone()
            Exit Sub
        End If

        'Check to see if user cancelled
        If RequestCancel Then
            ProgressDialogDone()
            Exit Sub
        End If

        'Make sure that they're not sending more than X recipients via MGOutlookPlugin.
        '  If they are, give them a warning.
        Dim numToEmails As Integer = MGToEmails(0, 1)
        ' Warns only above 4 recipients sent through Outlook, at an estimate of 5 seconds each.
        ' For example, 10 recipients gives "about 50 seconds".
        If numToEmails > 4 And Not sharedMyPrefs.MGSendViaMGSMTP Then
            Dim resMsg As String
            resMsg = MGMessageBox("You are sending " & numToEmails & " SalesGenius e-mails using your Outlook mail server." & vbCrLf & _
            "This will take about " & numToEmails * 5 & " seconds, and cannot be cancelled once started." & _
               vbCrLf & vbCrLf & "Ok to start sending " & EmailStr(numToEmails) & " now?", "YesNo", "Info", "SalesGenius")
            If resMsg = "No" Then
                ' ==> Bail
                ProgressDialogDone()
                Exit Sub
            End If
        End If

        'Show the progress diaglog box
        Dim msg As String

        If MGIsTestEmail Then
            msg = "Sending test e-mail to <" & MGToEmails(1, 1) & ">"
        Else
            msg = "Sending " & EmailStr(numToEmails)
        End If
        TheProgressDialog.TopMessage.Text = msg

        ' The send starts once the dialog is shown, on the dialog's own thread, the only one that
        ' may use its controls and Outlook's objects. Its exit paths close the dialog through
        ' ProgressDialogDone.
        AddHandler TheProgressDialog.Shown, Sub() SendEmailThread()
        TheProgressDialog.ShowDialog()
    End Sub

    Private Sub SendEmailThread()
        'Log into SalesGenius
        ProgressDialogUpdate("Logging in to SalesGenius", 10)
        Dim result As Array
        Dim email, pass As String

        email = sharedMyPrefs.MGLogin
        pass = sharedMyPrefs.MGPassword
        result = MGTestLogin(email, pass)
        ' Result arrays hold a code in (1,1), a message in (1,2) and a status in (1,3). Code "900"
        ' or any status other than OK is treated as a connection failure.
        If result(1, 1) = "900" Or result(1, 3) <> "OK" Then
            ProgressDialogDone()
            MGErrorBox("Unable to connect to SalesGenius.  Please check your internet connection and try again.", result)
            result = Nothing
            Exit Sub
        End If
        If result(1, 2) <> "Login successful" Then
            ProgressDialogDone()
            MGMessageBox("Invalid SalesGenius login e-mail or password.  Please enter your correct account information and try again.", "OK", "Warning", "SalesGenius")
            OpenMGPreferencesPanel()
            result = Nothing
            Exit Sub
        End If

        'Check to see if user cancelled
        If RequestCancel Then
            ProgressDialogDone()
            Exit Sub
        End If

        'Center the cursor on the progress dialog
        WaitCursor()

        ProgressDialogUpdate("Connected to SalesGenius", 20)

        'If this is a test email, then set activityID to 0
        Dim activityID As String
        Dim encodedActivityID As String
        If MGIsTestEmail Then
            ' Test e-mails have no server activity. activityID becomes "0", and encodedActivityID
            ' stays Nothing because only the non-test mail-server path reads it.
            activityID = 0
        Else
            'If this is a real email, then start up a new activity on MG Server and get activityID 
            Dim fromEmail, fromName As String
            fromEmail = MGFromEmail(1, 1)
            fromName = MGFromEmail(1, 2)

            Dim i As Integer
            Dim toInfo As String
            toInfo = ""
            ' One line per recipient, ended by vbCr, with the seven MGToEmails columns separated
            ' by tabs in column order.
            For i = 1 To MGToEmails(0, 1)
                toInfo = toInfo & MGToEmails(i, 1) & vbTab & MGToEmails(i, 2) & vbTab & MGToEmails(i, 3) _
                & vbTab & MGToEmails(i, 4) & vbTab & MGToEmails(i, 5) & vbTab & MGToEmails(i, 6) _
                & vbTab & MGToEmails(i, 7) & vbCr
            Next


            Dim res As Array
            res = StartMGActivity(sharedMyPrefs.MGSendViaMGSMTP, fromName, fromEmail, MGSubject, toInfo, MGHtmlBody)
            If res(1, 3) = "Unknown" Then
                ProgressDialogDone()
                MGErrorBox("Unable to create a SalesGenius activity." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", res)
                Exit Sub
            End If
            If res(1, 3) = "Error" Then
                ProgressDialogDone()
                MGMessageBox(res(1, 2), "OK", "Warning", "SalesGenius")
                Exit Sub
            End If

            'Check to see if user cancelled
            If RequestCancel Then
                ProgressDialogDone()
                Exit Sub
            End If

            Dim idParts() As String
            ' On success the server returns "activityID<TAB>encodedActivityID". The encoded form
            ' is only used to build the mail-server send address.
            idParts = Split(res(1, 2), vbTab)
            activityID = idParts(0)
            encodedActivityID = idParts(1)

        End If


        'Center the cursor on the progress dialog
        WaitCursor()

        ProgressDialogUpdate("Generating e-mails", 25)

        'Start the sendEmails function on MG Server and open one new e-mail in Outlook for each recipient
        SendEmailsViaOutlook(activityID, encodedActivityID)

        ProgressDialogUpdate("Done", 100)
        System.Threading.Thread.Sleep(500)

        ' A Nothing dialog means an error or cancel path has already closed it and shown its own
        ' message. In that case activation and the opt-out summary are both skipped.
        If TheProgressDialog IsNot Nothing Then
            ProgressDialogDone()

            'Don't call the TellMGToActivateActivity() function when sending via the SalesGenius mail server, or
            '  if the user is sending test emails
            If Not MGIsTestEmail And Not sharedMyPrefs.MGSendViaMGSMTP Then
                Dim ret = TellMGToActivateActivity(activityID)
                ' A second ProgressDialogDone is harmless, because it does nothing once the dialog
                ' is Nothing.
                If ret(1, 3) <> "OK" Then
                    ProgressDialogDone()
                    MGErrorBox("There was a problem activating this e-mail." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", ret)
                End If
            End If

            SendEmailThreadDone()

        End If
    End Sub

    'Make an e-mail using the Outlook collaboration object model
    Private Sub SendEmailsViaOutlook(ByVal activityID As String, ByVal encodedActivityID As String)
        d(1)
        Dim result As Array
        Dim curMailItem As Outlook.MailItem
        Dim newMailItem As Outlook.MailItem

        Dim i, valNow, inc, valMax As Integer
        Dim curValue As Integer

        Dim nl() As Char = Chr(13).ToString.ToCharArray

        Dim numEmails As Integer = MGToEmails(0, 1)
        valNow = TheProgressDialog.ProgressBar1.Value
        valMax = TheProgressDialog.ProgressBar1.Maximum

        ' Spreads the rest of the bar evenly across recipients; the Integer assignment rounds the
        ' Double result. From 25 of 100 with 4 recipients, 75 / 4 = 18.75 becomes 19. numEmails is
        ' at least 1 here, because GetCurrentEmailInfo rejects an empty recipient list.
        inc = (valMax - valNow) / numEmails
        curMailItem = GetCurrentMailItem()
        Dim savedNewMailItem As Boolean = False

        Dim numCycles As String
        For i = 1 To numEmails
            d(2)

            'Set numCycles
            numCycles = numEmails
            If sharedMyPrefs.MGSendViaMGSMTP Then
                numCycles = "1"
            End If

            TheProgressDialog.BottomMessage.Text = "Generating e-mail " & i & " of " & numCycles

            curValue = Int(i * inc)
            ' Rounding up inc can push i * inc past the bar's maximum, and ProgressBar.Value
            ' rejects values above Maximum.
            If curValue > valMax Then
                curValue = valMax
            End If
            TheProgressDialog.ProgressBar1.Value = curValue
            TheProgressDialog.Refresh()

            d(3)
            Dim fromEmail, fromName As String
            Dim toEmail, toName As String
            Dim subj, htmlBody, txtBody As String

            fromEmail = MGFromEmail(1, 1)
            fromName = MGFromEmail(1, 2)
            toEmail = MGToEmails(i, 1)
            toName = MGToEmails(i, 2)
            subj = MGSubject
            htmlBody = MGHtmlBody
            txtBody = MGTextBody

            If sharedMyPrefs.MGSendViaMGSMTP Then
                ' Send new e-mail to genius network
                d(4)

                'Get contactID so that we can put the correct To: email address into the outgoing e-mail
                Dim contactID As String
                If MGIsTestEmail Then
                    result = GetContactIDForEmailFromMG(fromEmail)
                    If result(1, 3) <> "OK" Then
                        ProgressDialogDone()
                        MGErrorBox("An error occurred while calling GetContactIDForEmailFromMG(): '" & result(1, 2) & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", result)
                        Exit Sub
                    End If
                    contactID = result(1, 2)
                    If contactID = "0" Then
                        ProgressDialogDone()
                        MGErrorBox("Unable to find a contact for e-mail = '" & fromEmail & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", result)
                        Exit Sub
                    End If
                End If

                'Set toEmail to the generic send address of the SalesGenius mail server
                If MGIsTestEmail Then
                    toEmail = """SalesGenius Mail Server"" <send-test-" & contactID & "@mailrelay.example>"
                Else
                    toEmail = """SalesGenius Mail Server"" <send-" & encodedActivityID & "@mailrelay.example>"
                End If

                d(5)
            End If

            d(6)
            ' Ask MG servers to give us the text of the outgoing e-mail they want us to send for this recipient
            If Not sharedMyPrefs.MGSendViaMGSMTP Then
                d(7)
                If MGIsTestEmail Then
                    'Only send the part of MGHtmlBody from the <body tag on over to SalesGenius in the getBody request below.
                    Dim bodyStart As String
                    bodyStart = Mid(MGHtmlBody, InStr(MGHtmlBody.ToLower, "<body", CompareMethod.Text))
                    result = GetBodyFromMG(activityID, toEmail, bodyStart)
                Else
                    result = GetBodyFromMG(activityID, toEmail)
                End If
                d(8)

                ' An opted-out contact gets no e-mail and is skipped silently; SendEmailThreadDone
                ' reports opt-outs once at the end. Skipping this way also bypasses the cancel
                ' check for that pass.
                If result(1, 3) = "Error" And (result(1, 2) = "Contact opted out") Then
                    Continue For
                End If

                If result(1, 3) <> "OK" Then
                    ProgressDialogDone()
                    MGErrorBox("An error occurred while calling GetBodyFromMG(): '" & result(1, 2) & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", result)
                    Exit For
                End If
                htmlBody = result(1, 2)

                If MGIsTestEmail Then
                    ' Only the part from "<body" onward was sent for the test body. The head that
                    ' comes before it is put back in front of the server's reply, e.g.
                    ' "<html><head>…</head>" plus the returned "<body>…".
                    Dim bodyEnd As String = Left(MGHtmlBody, InStr(MGHtmlBody.ToLower, "<body", CompareMethod.Text) - 1)
                    htmlBody = bodyEnd & htmlBody
                End If

                d(9)
            End If
            d(10)

            ' Create the outgoing e-mail with the extra links
            If i < numCycles Or MGIsTestEmail Or sharedMyPrefs.MGLeaveInDrafts Then
                newMailItem = curMailItem.Copy
                savedNewMailItem = True
            Else
                newMailItem = curMailItem
                savedNewMailItem = False
            End If

            'Set recipients
            newMailItem.To = ""
            newMailItem.CC = ""
            newMailItem.BCC = ""

            'Create a security manager object to handle the disabling of the Outlook security alerts
            d(11)
            Dim securityMgr As New ObroVik.Outlook.SecurityManager()
            Dim osmResult As ObroVik.Outlook.osmResult

            ' OOM warnings are disabled only when Check returns osmAllow, and the Finally resets
            ' them. This keeps the disabled state from lasting past the recipient calls.
            osmResult = securityMgr.Check(ObroVik.Outlook.osmWarningKind.osmOOM)
            If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                securityMgr.DisableOOMWarnings = True
            End If

            '========================================
            ' !!! This is the line that takes 10ms for each email recipient !!!
            d(12)
            Try
                d(13)
                ' When adding or resolving fails, the copy is released and the whole run stops.
                ' Recipients already sent to are not recalled.
                newMailItem.Recipients.Add(toEmail)
                d(14)
                newMailItem.Recipients.ResolveAll()
                d(15)
            Catch ex As Exception
                ProgressDialogDone()
                MGErrorBox("There was a problem adding the address '" & toEmail & "': " & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@helpdesk.example.", result)
                newMailItem = MyReleaseComObject(newMailItem)
                Exit Sub
            Finally
                If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                    securityMgr.DisableOOMWarnings = False
                End If
            End Try
            '========================================

            'Add the (outer) subject line to newMailItem
            newMailItem.Subject = subj
            d(16)
            If MGIsTestEmail Then
                newMailItem.Subject = newMailItem.Subject & " (SalesGenius test e-mail)"
            End If

            'Get the editor type of the current inspector
            Dim inspector As Outlook.Inspector = GetCurrentInspector()
            Dim editorType As Outlook.OlEditorType = inspector.EditorType
            inspector = MyReleaseComObject(inspector)

            'Set the HTML body
            d(17)
            newMailItem.HTMLBody = htmlBody

            'Switch back to default MAPI collaboration objects
            d(18)
            'Save the new mail item in the drafts folder
            osmResult = securityMgr.Check(ObroVik.Outlook.osmWarningKind.osmOOM)
            If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                securityMgr.DisableOOMWarnings = True
            End If
            Try
                If savedNewMailItem = True Then
                    d(19)
                    newMailItem.Save()
                    d(19.5)
                End If

                d(22)
                ' The dialog is hidden before Send whenever the open draft itself is sent, and on
                ' every mail-server send. Copies sent through Outlook keep it visible.
                If Not savedNewMailItem Or sharedMyPrefs.MGSendViaMGSMTP Then
                    d(22.5)
                    ProgressDialogHide()
                    d(22.6)
                End If

                'Send the email.
                d(23)
                newMailItem.Send()
                d(23.5)

            Catch ex As Exception
                ProgressDialogDone()
                MGErrorBox("There was a problem sending this e-mail: " & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@helpdesk.example.", result)
                ' The dialog is now closed. SendEmailThread therefore skips activation and the
                ' opt-out summary for this run.
                Exit For
            Finally
                ' Only copies are released here. The open draft from GetCurrentMailItem is not
                ' released by this loop.
                If savedNewMailItem Then
                    newMailItem = MyReleaseComObject(newMailItem)
                End If

                If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                    securityMgr.DisableOOMWarnings = False
                End If
            End Try

            'Check to see if user cancelled
            d(24)
            ' Cancel is only checked after a recipient has been sent, so a message that has
            ' already gone out is kept.
            If RequestCancel Then
                ProgressDialogDone()
                Exit For
            End If

            'When sending MGSMTP e-mails, MGServer does the actual sending.  So don't bother generating e-mails more than once
            If sharedMyPrefs.MGSendViaMGSMTP Then
                Exit For
            End If
        Next
    End Sub

    Private Sub SendEmailThreadDone()
        Dim msg As String
        Dim numBefore As Integer = MGToEmails(0, 1)
        Dim numAfter As Integer = 0

        If MGIsTestEmail Then
            Exit Sub
        End If

        'Check for opt_out_status
        Dim result As Array

        result = GetOptedOutContactsFromMG(False)
        If result(1, 3) <> "OK" Then
            ProgressDialogDone()
            MGErrorBox("An error occurred while calling GetOptedOutContactsFromMG() from SendEmailThreadDone(): '" & result(1, 2) & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", result)
            Exit Sub
        End If
        Dim emailsStr As String = result(1, 2)

        'Now close the progress dialog, so that the user can click OK on the info message that follows
        Dim optedOutMsg As String = ""
        ' The server lists opted-out addresses one per line; an empty reply means none.
        If emailsStr <> "" Then
            Dim emails() As String
            emails = Split(emailsStr, vbCrLf)
            numAfter = emails.Length
            Dim tmp1 As String
            tmp1 = ""
            Dim j As Integer
            For j = 0 To numAfter - 1
                tmp1 = tmp1 & "    - " & emails(j) & vbCrLf
            Next
            If numAfter = 1 Then
                optedOutMsg = " because the following recipient opted out:" & vbCrLf & tmp1
            Else
                optedOutMsg = " because the following " & numAfter & " recipients opted out:" & vbCrLf & tmp1
            End If
        End If

        'Tell them which users opted out
        If Not sharedMyPrefs.MGSendViaMGSMTP Then
            If numAfter > 0 Then
                ' With 5 recipients and 2 opt-outs this reads "3 of 5 e-mails will be sent because
                ' the following 2 recipients opted out:".
                msg = (numBefore - numAfter) & " of " & EmailStr(numBefore) & " will be sent"
            Else
                msg = EmailStr(numBefore) & " were sent"
            End If
        Else
            If numAfter > 0 Then
                msg = (numBefore - numAfter) & " of " & EmailStr(numBefore) & " will be sent"
            Else
                msg = EmailStr(numBefore) & " will be sent"
            End If
        End If

        If numAfter > 0 Then
            msg = msg & optedOutMsg
        End If

        ProgressDialogDone()

        'Display message
        If numAfter > 0 Then
            MGMessageBox(msg, "OK", "Info", "SalesGenius")
        End If
    End Sub

    'Load the info into MGFromEmail, MGToEmails, MGSubject, MGHtmlBody, MGTextBody, MGUrls, and MGPhishing
    '  return false if there was a problem
    Public Function GetCurrentEmailInfo() As Boolean
        'Create and populate the main mail item object and some other interop objects
        Dim curItem As Outlook.MailItem
        curItem = GetCurrentMailItem()
        curItem.Save()

        'Get info from current Outlook email
        GetFromInfo(curItem)
        If MGIsTestEmail Then
            MGToEmails(0, 1) = 1
            MGToEmails(1, 1) = sharedMyPrefs.MGSendTestEmailsTo
        Else
            GetToInfo(curItem)
        End If
        GetSubjectAndBodyInfo(curItem)

        'Make sure that the opened mailitem is not an e-mail from MGPlugin.  If so, give them an error
        '  and don't allow them to send a new e-mail.
        Dim i As Integer
        Dim retStr As String = ""

        ' -1 means the failure was already reported, so no error list is shown.
        If MGToEmails(0, 1) = -1 Then
            Return False
        End If

        'Check MGToEmails array for any clear errors
        If MGToEmails(0, 1) = 0 Then
            retStr = retStr & "   - No recipients" & vbCrLf
        End If

        If MGSubject = "" Then
            retStr = retStr & "   - No subject" & vbCrLf
        End If


        If MGTextBody = "" Then
            retStr = retStr & "   - No body" & vbCrLf
        End If

        'Check MGUrls array for any clear errors
        If MGUrls(0, 1) = 0 Then
            retStr = retStr & "   - No URLs in the body" & vbCrLf
        End If

        If MGUrls(0, 1) = -99 Then
            retStr = retStr & "   - One or more URLs in the message have already been converted to SalesGenius GURLs." & vbCrLf
            retStr = retStr & "     Please modify those URLs and try again." & vbCrLf
        End If

        'Check other things like size of message body
        If curItem.Size > 8000 * 1024 Then
            retStr = retStr & "   - Message is too large (over 8MB)" & vbCrLf
        End If

        For i = 1 To MGToEmails(0, 1)
            ' A recipient on the server's relay domain marks an item the add-in already generated.
            ' Exit Function returns False, the Boolean default.
            If InStr(MGToEmails(i, 1), "@mailrelay.example", CompareMethod.Text) Then
                retStr = retStr & _
                   "   - Invalid recipient '" & MGToEmails(i, 1) & "'" & vbCrLf & _
                   "   Use the Outlook 'Send' button to send this e-mail now."

                Dim fld As String
                fld = GetFolderNameOfCurrentMailItem()
                If fld <> "Sent Items" Then
                    MGMessageBox("This e-mail was generated by SalesGenius.  " & _
                        "Use the Outlook 'Send' button to send this e-mail now.", _
                        "OK", "Info", "SalesGenius")
                Else
                    MGMessageBox("This e-mail was generated by SalesGenius and should not be sent again.", "OK", "Info", "SalesGenius")
                End If

                MGToEmails(0, 1) = -1
                Exit Function
            End If
        Next

        'Check for mouse-over phishing
        Dim numLinks As Integer = MGPhishing(0, 1)
        If numLinks > 0 Then
            Dim lnkStr As String
            lnkStr = "link"
            If numLinks <> 1 Then
                lnkStr = "links"
            End If
            retStr = retStr & "   - There appears to be " & numLinks & " phishing " & lnkStr & " in this e-mail:" & vbCrLf

            ' At most 10 phishing links are listed, although the count line reports all of them.
            Dim maxLinks As Integer = 10
            If MGPhishing(0, 1) < maxLinks Then
                maxLinks = MGPhishing(0, 1)
            End If
            For i = 1 To maxLinks
                retStr = retStr & "       Display Text: " & MGPhishing(i, 2) & vbCrLf
                retStr = retStr & "                     Link: " & MGPhishing(i, 1) & vbCrLf
                retStr = retStr & vbCrLf
            Next
        End If

        'Print out the errors that occurred
        If retStr = "" Then
            ' ==> No errors
            Return True
        End If

        retStr = "This e-mail cannot be sent with SalesGenius because of the following errors:" & vbCrLf & retStr
        ProgressDialogDone()
        MGMessageBox(retStr, "OK", "Info", "SalesGenius")

        ' Shown after the error list, and only when there are no links and the body looks
        ' converted from plain text.
        If MGUrls(0, 1) = 0 And InStr(MGHtmlBody, "Converted from text/plain format", CompareMethod.Text) > 0 Then
            retStr = "It appears that you are sending a plain text e-mail.  For best results with" & vbCrLf & _
            "SalesGenius, you should use HTML e-mail."
            MGMessageBox(retStr, "OK", "Info", "SalesGenius")
        End If

        Return False
    End Function

    Private Sub GetFromInfo(ByVal curItem As Outlook.MailItem)
        Dim i As Integer

        'Create a security manager object to handle the disabling of the Outlook security alerts
        Dim securityMgr As New ObroVik.Outlook.SecurityManager()

        Dim osmResult As ObroVik.Outlook.osmResult = securityMgr.Check(ObroVik.Outlook.osmWarningKind.osmOOM)

        If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
            securityMgr.DisableOOMWarnings = True
        End If

        Dim fromName As String
        Dim fromEmail As String

        fromName = ""
        fromEmail = ""
        Try
            fromName = curItem.SenderName
            fromEmail = CType(curItem, Object).SenderEmailAddress
        Catch ex As Exception
            'ignore
        Finally
            If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                securityMgr.DisableOOMWarnings = False
            End If
        End Try

        'Some Outlook e-mails (like Microsoft Contacts e-mails) do not have
        'a .SenderEmailAddress.  So if that is the case, get the name from
        'the SalesGenius server, and set the e-mail address to the value
        'stored in MGLogin.  We need to do this because we need to send something 
        'in the "From" address to the SalesGenius mail server for regular e-mails.  
        'Otherwise, the outgoing e-mail from the SalesGenius mail server will be 
        'from "localhost".
        If fromName = "" Or fromEmail = "" Then
            If fromName = "" Then
                fromName = GetCustomerNameFromMGServer()
            End If
            If fromEmail = "" Then
                fromEmail = sharedMyPrefs.MGLogin
            End If
        End If

        MGFromEmail(1, 1) = fromEmail
        MGFromEmail(1, 2) = fromName
    End Sub


    Private Sub GetToInfo(ByVal curItem As Outlook.MailItem)
        Dim toInfo As String
        Dim Recipients As Outlook.Recipients = Nothing
        Dim i As Integer
        Dim Recipient As Outlook.Recipient = Nothing
        Dim resolvedAddress As Outlook.AddressEntry

        'Create a security manager object to handle the disabling of the Outlook security alerts
        Dim securityMgr As New ObroVik.Outlook.SecurityManager()

        Dim osmResult As ObroVik.Outlook.osmResult
        osmResult = securityMgr.Check(ObroVik.Outlook.osmWarningKind.osmOOM)

        If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
            securityMgr.DisableOOMWarnings = True
        End If
        toInfo = ""
        Dim numRecipients As Integer
        Try
            Recipients = curItem.Recipients

            Recipients.ResolveAll()
            numRecipients = Recipients.Count
            ' The count is reset before GetContactInfoForAddressEntry appends rows. A later -1
            ' means a problem has already been reported.
            MGToEmails(0, 1) = 0


            For i = 1 To numRecipients
                Recipient = Recipients.Item(i)
                Recipient.Resolve()
                If Recipient.Resolved Then
                    GetContactInfoForAddressEntry(Recipient.AddressEntry)
                    Recipient = MyReleaseComObject(Recipient)
                Else
                    Dim txt As String
                    txt = Recipient.Name
                    Recipient = MyReleaseComObject(Recipient)
                    ProgressDialogDone()
                    MGErrorBox("There was a problem resolving the recipient " & i & " = '" & txt & "'." & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@helpdesk.example.", Nothing)
                    MGToEmails(0, 1) = -1
                    ' Stops at the first recipient that does not resolve. The -1 makes
                    ' GetCurrentEmailInfo return False without another message.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ProgressDialogDone()
            MGErrorBox("There was a problem getting this e-mail's 'To:' information: " & vbCrLf & vbCrLf & "    " & ex.Message & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@helpdesk.example.", Nothing)
            MGToEmails(0, 1) = -1
        Finally
            Recipients = MyReleaseComObject(Recipients)
            If Recipient IsNot Nothing Then Recipient = MyReleaseComObject(Recipient)
            If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                securityMgr.DisableOOMWarnings = False
            End If
        End Try


        'Check to see if "All opted out" Even though this could conceivably be done in MGServer, it actually
        '  would cause more work.  We would need to pull out each e-mail address from the toInfo variable
        '  that we send over in the startActivity() call, and for each one check the CustomerRecipientLog
        '  table to see if the optOutFlag is set.  If so, then get rid of that e-mail.  If all the 
        '  e-mails in startActivity() were stripped out due to opt-outs, then we would obviously have to 
        '  check here and tell the user.  So all we're skimping on is having to get the first e-mail address 
        '  in toInfo.  We'll do it here and save some time.
        If MGToEmails(0, 1) > 0 Then
            Dim res

            Dim numOpted As Integer

            res = GetOptedOutContactsFromMG(True)
            If res(1, 3) <> "OK" Then
                ProgressDialogDone()
                MGErrorBox("An error occurred while calling GetOptedOutContactsFromMG() from GetToInfo(): '" & res(1, 2) & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", res)
                Exit Sub
            End If
            numOpted = CInt(res(1, 2))
            ' Compares against the expanded recipient count, after groups were unrolled.
            If numOpted = MGToEmails(0, 1) Then
                MGMessageBox("All recipients have opted out of receiving e-mails from you. " & _
                   "Please modify your recipient list and try again.", "OK", "Info", "SalesGenius")
                MGToEmails(0, 1) = -1
            End If
        End If

    End Sub


    'Return name and email address entry object
    Private Sub GetContactInfoForAddressEntry(ByVal addressEntry As Outlook.AddressEntry)
        Dim email As String
        email = ""

        'Bail if an earlier recipient had a problem
        If MGToEmails(0, 1) = -1 Then
            Exit Sub
        End If

        ' A Nothing Members means a single address. Otherwise the entry is a group whose members
        ' are added recursively, including nested groups.
        If addressEntry.Members Is Nothing Then
            Dim i As Integer
            i = MGToEmails(0, 1) + 1
            If i > MGToEmails.Length Then
                MGErrorBox("Error: Can't handle more than " & CStr(MGToEmails.Length) & " recipients.", Nothing)
                Exit Sub
            End If
            MGToEmails(0, 1) = i
            email = addressEntry.Address

            'Check to see if the email is an /o=... type thing, in which case get the SMTP address from HrGetOneProp
            Dim Redemption As Interop.SalesGeniusHelperDll.MAPIUtils = GetRedemptionObj()
            ' Legacy "/o=" addresses are swapped for the SMTP address read through the helper DLL.
            ' If that lookup fails, the "/o=" string is kept.
            If (Left(email, 3) = "/o=") And Redemption IsNot Nothing Then
                Dim entryID As String = addressEntry.ID
                Try
                    Dim PR_SMTP_ADDRESS As Object = &H39FE001E
                    email = Redemption.HrGetOneProp(addressEntry.MAPIOBJECT, PR_SMTP_ADDRESS)
                Catch ex As Exception
                    'ignore errors..
                Finally
                End Try
            End If

            Dim res
            res = LookupContactByEmail(email)
            ' Column order: 1 e-mail, 2 full name, 3 first name, 4 last name, 5 business phone, 6
            ' company, 7 contact EntryID.
            If res(0) = True Then
                MGToEmails(i, 1) = res(1)
                MGToEmails(i, 2) = res(2)
                MGToEmails(i, 3) = res(3)
                MGToEmails(i, 4) = res(4)
                MGToEmails(i, 5) = res(5)
                MGToEmails(i, 6) = res(6)
                MGToEmails(i, 7) = res(7)

            Else
                ProgressDialogDone()
                MGErrorBox("There was a problem resolving the recipient '" & addressEntry.Name & "'." & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@helpdesk.example.", Nothing)
                MGToEmails(0, 1) = -1
            End If
        Else
            ' It's a group.  Unroll it.
            Dim addressEntries As Outlook.AddressEntries = addressEntry.Members
            Dim numMemb As Integer = addressEntries.Count
            Dim j As Integer
            For j = 1 To numMemb
                Dim addy As Outlook.AddressEntry = addressEntries.Item(j)
                GetContactInfoForAddressEntry(addy)
                addy = MyReleaseComObject(addy)
            Next
            addressEntries = MyReleaseComObject(addressEntries)
        End If
    End Sub

    Private Function LookupContactViaRedemption(ByVal email As String) As Array
        Dim res(7) As String
        res(0) = True
        res(1) = email
        res(2) = ""
        res(3) = ""
        res(4) = ""
        res(5) = ""
        res(6) = ""
        res(7) = ""

        Dim currRDOSession As Interop.SalesGeniusHelperDll.RDOSession = Nothing
        Dim rdoIndex As Integer
        Dim rdoItem As Object
        Dim columnTags As Object() = New Object(5) {}
        Dim Filter As Interop.SalesGeniusHelperDll.TableFilter = Nothing
        Dim rxi As Interop.SalesGeniusHelperDll.RestrictionProperty = Nothing
        Dim MAPITable As Interop.SalesGeniusHelperDll.MAPITable = Nothing
        Try
            Dim ns As Outlook.NameSpace = GetCurrentMAPISession()
            Dim defaultContactsFolder As Outlook.MAPIFolder = ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)

            currRDOSession = CreateObject("SalesGeniusHelperDll.SGRDOSession")
            currRDOSession.MAPIOBJECT = CType(defaultContactsFolder.Session, Object).MAPIOBJECT

            Dim rdoAddressLists As Interop.SalesGeniusHelperDll.RDOAddressLists = currRDOSession.AddressBook.AddressLists()
            Dim rdoAddressList As Interop.SalesGeniusHelperDll.RDOAddressList

            'get total count
            Dim cRDOAddressLists As Integer
            cRDOAddressLists = rdoAddressLists.Count
            For rdoIndex = 0 To cRDOAddressLists - 1
                rdoAddressList = rdoAddressLists.Item(rdoIndex)
                Dim listName As String = rdoAddressList.Name
                ' get full information about the AddressList
                Dim FindListByName As Interop.SalesGeniusHelperDll.RDOAddressList
                Dim numAddys As Integer
                Try
                    FindListByName = currRDOSession.AddressBook.AddressLists(False).Item(listName)
                    numAddys = FindListByName.AddressEntries.Count
                Catch ex As Exception
                    ' Address lists that cannot be opened or have no entries are skipped; the
                    ' first list with a matching row wins.
                    GoTo CONTINUE_HERE
                End Try
                If numAddys = 0 Then
                    GoTo CONTINUE_HERE
                End If

                Dim restrictionMatch As Object = 4
                Dim restrictionRelop As Object = 4
                Dim pr_display_name As Object = &H3001001E
                Dim pr_email_address As Object = &H3003001E
                Dim pr_given_name As Object = &H3A06001E
                Dim pr_surname As Object = &H3A11001E
                Dim pr_company_name As Object = &H3A16001E
                Dim pr_business_telephone_number As Object = &H3A08001E
                Dim pr_anr As Object = &H360C001E

                MAPITable = CreateObject("SalesGeniusHelperDll.SGMAPITable")
                MAPITable.Item = FindListByName.AddressEntries

                Filter = MAPITable.Filter
                Filter.Clear()
                rxi = CType(Filter.SetKind(CType(restrictionMatch, Integer)), Object)
                rxi.ulPropTag = CType(pr_anr, Integer)
                rxi.relop = CType(restrictionRelop, Integer)
                rxi.lpProp = email
                Filter.Restrict()

                columnTags(0) = pr_display_name
                columnTags(1) = pr_email_address
                columnTags(2) = pr_given_name
                columnTags(3) = pr_surname
                columnTags(4) = pr_company_name
                columnTags(5) = pr_business_telephone_number

                MAPITable.Columns = columnTags
                MAPITable.GoToFirst()
                rdoItem = MAPITable.GetRow()
                If Not rdoItem Is Nothing Then
                    ' Columns follow columnTags: 0 is display name, 2 given name, 3 surname.
                    res(2) = rdoItem(0)
                    res(3) = rdoItem(2)
                    res(4) = rdoItem(3)
                    res(7) = ""
                    Exit For
                End If
CONTINUE_HERE:
            Next
        Catch ex As Exception
            WriteToDebugFile("LookupContactViaRedemption(): " & ex.Message, True, True)
        Finally
            MAPITable = MyReleaseComObject(MAPITable)
            currRDOSession = MyReleaseComObject(currRDOSession)

        End Try


        Return res
    End Function
    Private Function LookupContactByEmail(ByVal email As String) As Array
        Dim found As Boolean
        Dim contactItem As Object
        Dim res(7) As String

        Dim ns As Outlook.NameSpace = GetCurrentMAPISession()
        Dim contactsFolder As Outlook.MAPIFolder = ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)

        Dim restrictStr As String
        Dim items As Outlook.Items
        restrictStr = "[Email1Address] <> vbNullString Or [Email2Address] <> vbNullString Or [Email3Address] <> vbNullString "
        items = contactsFolder.Items.Restrict(restrictStr)

        Dim i As Integer
        Dim numItems As Integer

        items.SetColumns("FirstName, LastName, BusinessTelephoneNumber, CompanyName, Email1Address, Email2Address, Email3Address")

        numItems = items.Count

        Dim cardType As String
        found = False
        For i = 1 To numItems
            contactItem = items.Item(i)
            'Use cardType because casting contactItem to a Outlook.ContactItem breaks consuming
            'applications other than Outlook and PowerPoint.
            cardType = TypeName(contactItem)

            If cardType = "ContactItem" Then
                ' Matches when the stored address begins with the given address, ignoring case.
                If InStr(contactItem.Email1Address, email, CompareMethod.Text) = 1 Then
                    found = True
                    Exit For
                End If
                If InStr(contactItem.Email2Address, email, CompareMethod.Text) = 1 Then
                    found = True
                    Exit For
                End If
                If InStr(contactItem.Email3Address, email, CompareMethod.Text) = 1 Then
                    found = True
                    Exit For
                End If
            Else
                'Ignore this item if it is not a ContactItem.
            End If
        Next

        'If the LookupContactByEmail function is called when someone is sending a test MGOutlookPlugin e-mail to themselves, then theirs
        'might not be a contact.  But allow them to send it anyway.
        If Not found And email <> "" Then
            Dim res2() As String
            res2 = LookupContactViaRedemption(email)
            res(0) = True
            res(1) = res2(1)
            res(3) = res2(3)
            res(4) = res2(4)
            ' Full name is first plus last, trimmed, so two empty parts give "" rather than " ".
            res(2) = res2(3) & " " & res2(4)
            res(2) = res(2).Trim()
            res(5) = res2(5)
            res(6) = res2(6)
            res(7) = res2(7)
        ElseIf found Then
            res(0) = True
            res(1) = email
            res(2) = contactItem.FirstName & " " & contactItem.LastName
            res(3) = contactItem.FirstName
            res(4) = contactItem.LastName
            res(5) = contactItem.BusinessTelephoneNumber
            res(6) = contactItem.CompanyName
            res(7) = contactItem.EntryID
        Else
            res(0) = False
        End If

        items = MyReleaseComObject(items)
        contactsFolder = MyReleaseComObject(contactsFolder)
        ns = MyReleaseComObject(ns)

        Return res
    End Function


    Private Sub GetSubjectAndBodyInfo(ByVal curItem As Outlook.MailItem)
        'Get subject and body information
        Dim subjectStr As String
        Dim htmlBodyStr As String
        Dim txtBodyStr As String

        'Create a security manager object to handle the disabling of the Outlook security alerts
        Dim securityMgr As New ObroVik.Outlook.SecurityManager()

        Dim osmResult As ObroVik.Outlook.osmResult = securityMgr.Check(ObroVik.Outlook.osmWarningKind.osmOOM)

        If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
            securityMgr.DisableOOMWarnings = True
        End If
        Try
            'get simple strings
            subjectStr = curItem.Subject
            htmlBodyStr = curItem.HTMLBody
            txtBodyStr = curItem.Body

            ' When the helper DLL cannot be created or read, the values read through the Outlook
            ' object model above are kept.
            Try
                ' If the oldMailItem is encrypted, then the htmlBody and body properties above will cause
                '  Outlook 2007 to crash.  To prevent this, call code in SalesGeniusHelperDLL to get the accurate information.
                Dim safeMailItem As Interop.SalesGeniusHelperDll.SafeMailItem
                safeMailItem = CreateObject("SalesGeniusHelperDll.SGSafeMailItem")
                safeMailItem.Item = curItem
                htmlBodyStr = safeMailItem.HTMLBody
                txtBodyStr = safeMailItem.Body
                safeMailItem = MyReleaseComObject(safeMailItem)
            Catch ex As Exception
                'ignore errors..
            End Try

        Catch ex As Exception
            MGErrorBox("GetSubjectAndBodyInfo(2): " & ex.Message, Nothing)
        Finally
            If osmResult = ObroVik.Outlook.osmResult.osmAllow Then
                securityMgr.DisableOOMWarnings = False
            End If
        End Try

        If subjectStr Is Nothing Then
            MGSubject = ""
        Else
            MGSubject = subjectStr.Trim
        End If

        If htmlBodyStr Is Nothing Then
            MGHtmlBody = ""
        Else
            MGHtmlBody = htmlBodyStr.Trim
        End If

        If txtBodyStr Is Nothing Then
            MGTextBody = ""
        Else
            MGTextBody = txtBodyStr.Trim
        End If

        'Add opt-out links and image bugs to replies if the sharedMyPrefs.MGAddOptOutLinks and/or MGAddImageBugs fields are set
        If sharedMyPrefs.MGAddOptOutLinks Then
            Dim optOutStr As String
            ' [OPTOUTLINK] is inserted literally; nothing in this class replaces it.
            optOutStr = "<font size='1'>To opt out of receiving messages from this sender in the future, <a href='[OPTOUTLINK]'>please click here</a>.</font>"

            ' Every "</body>" is matched regardless of case. A body without one gets no opt-out
            ' text in its HTML.
            MGHtmlBody = Replace(MGHtmlBody, "</body>", "<p>" & optOutStr & "</p></body>", , , vbTextCompare)

            If InStr(txtBodyStr, "</body>", CompareMethod.Text) Then
                MGTextBody = Replace(MGTextBody, "</body>", "<p>" & optOutStr & "</p></body>", , , vbTextCompare)
            Else
                optOutStr = "To opt out of receiving messages from this sender in the future, please click here <[OPTOUTLINK]>."
                MGTextBody = MGTextBody & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                   optOutStr
            End If
        End If

        If sharedMyPrefs.MGAddImageBugs Then
            MGHtmlBody = Replace(MGHtmlBody, "</body>", "<p><img src=""[[IMGBUGLINK]]"" height=""3"" width=""40"" alt=""""></p></body>", , , vbTextCompare)
            If InStr(MGTextBody, "</body>", CompareMethod.Text) > 0 Then
                MGTextBody = Replace(MGTextBody, "</body>", "<p><img src=""[[IMGBUGLINK]]"" height=""3"" width=""40"" alt=""""></p></body>", , , vbTextCompare)
            End If

        End If

        'Parse the subjectStr and htmlBodyStr strings for URLs 
        Dim urlElement(1000) As String
        Dim urlElementPos(1000) As Integer
        Dim matchUrl As Integer
        Dim matchLen As Integer
        Dim url As String
        Dim txt As String
        Dim s As String
        s = MGHtmlBody

        Dim coll As MatchCollection
        ' Only double-quoted http/https hrefs whose host has at least one dot are collected. The
        ' trailing space appended to the input gives the final character class something to stop
        ' on.
        Dim re1b As New Regex("href=""(https?://(([\w\-]+\.)+[^ <'\f\n\r\t\v]+))""", RegexOptions.IgnoreCase)
        coll = re1b.Matches(s & " ")
        MGUrls(0, 1) = coll.Count
        If coll.Count >= MGUrls.Length Then
            MGErrorBox("Error: Can't handle more than " & CStr(MGUrls.Length) & " urls in an email.", Nothing)
            Exit Sub
        ElseIf coll.Count = 0 Then
            MGUrls(0, 1) = 0
            Exit Sub
        End If

        Dim numUrls As Integer = 0
        Dim i, j As Integer
        For i = 0 To coll.Count - 1
            Dim m As Match = coll(i)
            matchUrl = CType(m.Index, Integer)
            matchLen = CInt(m.Length)
            url = Mid(s, matchUrl + 1, matchLen)
            txt = url.ToLower

            'Ignore SalesGenius GURLS.  Because of the hooks in the HandleUrls() MGOutlook.vb function, we'll be getting
            '  HTML fragments like this into the SalesGenius web analytics system, too.  We must ignore them to 
            '  prevent links to activities from being propagated.
            Dim MGRewriterDomains() As String
            MGRewriterDomains = GetMGRewriterDomains()
            Dim dom As String

            For Each dom In MGRewriterDomains
                ' txt is lower-cased and IndexOf is case-sensitive, so rewriter domains only match
                ' when given in lower case. Position 0 cannot match a domain, because every match
                ' starts with href=.
                If Not (dom = "") And txt.IndexOf(dom) > 0 Then
                    MGUrls(0, 1) = -99
                End If
            Next

            If MGUrls(0, 1) = -99 Then
                Exit For
            End If

            Dim found As Boolean = False
            For j = 1 To numUrls
                If MGUrls(j, 1) = url Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                numUrls = numUrls + 1
                If txt.IndexOf("href=") = 0 Then
                    MGUrls(numUrls, 1) = url
                    matchLen = url.Length
                    url = Mid(url, 7, matchLen - 7)
                    MGUrls(numUrls, 2) = url
                Else
                    MGUrls(numUrls, 1) = url
                    MGUrls(numUrls, 2) = url
                End If
            End If
            MGUrls(0, 1) = numUrls
        Next

        s = Mid(MGHtmlBody, InStr(MGHtmlBody.ToLower, "<body", CompareMethod.Text))
        Dim res As Array
        res = CountBodyLinksFromMG(s)

        If res(1, 3) <> "OK" Then
            ProgressDialogDone()
            MGErrorBox("An error occurred while calling CountBodyLinksFromMG(): '" & res(1, 2) & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", res)
            MGUrls(0, 1) = 0
            Exit Sub
        End If

        Dim ret As String
        ret = res(1, 2)

        Dim numBodyLinks As String
        numBodyLinks = ""

        Dim urlStr() As String
        ' The reply's first line is the link count. Each later line is "link<TAB>display text" for
        ' one suspected phishing link. For "2\r\nA\tB\r\nC\tD", UBound gives 2 phishing rows.
        urlStr = Split(ret.TrimEnd(ControlChars.Cr, ControlChars.Lf), vbCrLf)
        numBodyLinks = urlStr(0)
        If IsNumeric(numBodyLinks) = False Then
            ProgressDialogDone()
            MGErrorBox("Invalid return value from CountBodyLinksFromMG(): '" & numBodyLinks & "'." & vbCrLf & vbCrLf & "Please contact support@helpdesk.example.", res)
            MGUrls(0, 1) = 0
        Else
            ' The server's link count replaces the count left by the local scan, and
            ' GetCurrentEmailInfo checks this value for the 0 and -99 cases.
            MGUrls(0, 1) = CInt(numBodyLinks)
        End If

        'Save suspected mouse-over fishing links
        Dim numPhishingLinks As Object
        Dim phishArray() As Object
        numPhishingLinks = UBound(urlStr)
        ' Rows 1..n of MGPhishing hold the link in column 1 and the display text in column 2.
        MGPhishing(0, 1) = numPhishingLinks
        If numPhishingLinks <= 0 Then
            Exit Sub
        End If
        For i = 1 To numPhishingLinks
            ' Blank lines leave their row empty; a trailing line break was trimmed before the split.
            If urlStr(i) <> "" Then
                phishArray = Split(urlStr(i), vbTab)
                MGPhishing(i, 1) = phishArray(0).Trim
                MGPhishing(i, 2) = phishArray(1).Trim
            End If

        Next


        'clean up
        re1b = Nothing
    End Sub


    '************************************************************************************************
    '    SERVER HTTP REQUESTS
    '************************************************************************************************
    Private Function StartMGActivity(ByVal sendViaMGSMTP As Boolean, ByVal fromName As String, ByVal fromEmail As String, ByVal subject As String, ByVal toInfo As String, ByVal bodyHtml As String) As Array
        Dim url As String
        url = "fn=startActivity" & _
            "&sendViaMGSMTP=" & MyUrlEncode(sendViaMGSMTP) & _
            "&fromName=" & MyUrlEncode(fromName) & _
            "&fromEmail=" & MyUrlEncode(fromEmail) & _
            "&subject=" & MyUrlEncode(subject) & _
            "&toInfo=" & MyUrlEncode(toInfo) & _
            "&htmlBody=" & MyUrlEncode(bodyHtml)
        Dim res As Array
        res = StandardHTTPRequest("POST", url, True)
        Return (res)
    End Function

    Private Function CountBodyLinksFromMG(ByVal body As String) As Array
        Dim url As String
        url = "fn=countLinks&htmlBody=" & MyUrlEncode(body)
        Dim res As Array
        res = StandardHTTPRequest("POST", url, True)
        Return (res)
    End Function


    Private Function GetBodyFromMG(ByVal activityID As String, ByVal toEmail As String, Optional ByVal htmlBody As String = "") As Array
        Dim url As String
        url = "fn=getBody&activityID=" & MyUrlEncode(activityID) & _
            "&toEmail=" & MyUrlEncode(toEmail) & _
            "&htmlBody=" & MyUrlEncode(htmlBody)
        Dim res As Array
        res = StandardHTTPRequest("POST", url, True)
        Return (res)
    End Function

    Private Function GetOptedOutContactsFromMG(ByVal isCountOnly As Boolean) As Array
        Dim emails As String = ""
        Dim i As Integer
        For i = 1 To MGToEmails(0, 1)
            ' Each address is followed by a comma, including the last.
            emails = emails & MGToEmails(i, 1) & ","
        Next

        Dim fn As String
        ' The count-only form returns a single number. The full form returns the opted-out
        ' addresses.
        If isCountOnly Then
            fn = "countOptedOutEmails"
        Else
            fn = "getOptedOutEmails"
        End If
        Dim url As String
        url = "fn=" & fn & "&emails=" & MyUrlEncode(emails)
        Dim res As Array
        res = StandardHTTPRequest("POST", url, True)
        Return (res)
    End Function

    Private Function GetContactIDForEmailFromMG(ByVal email As String) As Array
        Dim url As String
        url = "fn=getContactIDForEmail&email=" & MyUrlEncode(email)
        Dim res As Array
        res = StandardHTTPRequest("GET", url, True)
        Return (res)
    End Function

    Private Function TellMGToActivateActivity(ByVal activityID As String) As Array
        Dim url As String
        url = "fn=activateActivity&activityID=" & MyUrlEncode(activityID)
        Dim res As Array
        res = StandardHTTPRequest("GET", url, True)
        Return (res)
    End Function

    Private Function EmailStr(ByVal numEmails As Integer)
        ' 1 gives "1 e-mail"; any other number, including 0, gives the plural.
        If numEmails = 1 Then
            Return numEmails & " e-mail"
        Else
            Return numEmails & " e-mails"
        End If
    End Function

    ' Just used for testing
    Private Sub TestProgressThread()
        Dim barIndex As Integer
        For barIndex = 1 To 20
            TheProgressDialog.ProgressBar1.Value = barIndex
            TheProgressDialog.BottomMessage.Text = "Loop " & barIndex
            If TheProgressDialog.Visible Then
                TheProgressDialog.Refresh()
            End If
            System.Threading.Thread.Sleep(250)
            If RequestCancel Then
                Exit For
            End If
        Next
        ProgressDialogDone()
        DefaultCursor()
    End Sub
End Class
