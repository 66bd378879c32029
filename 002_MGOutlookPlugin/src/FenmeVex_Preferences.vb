' Keeps the plug-in's user settings as public fields and saves them as XML in a per-user
' application-data folder using XmlSerializer. ReadPreferences deserializes a whole second
' instance and copies its fields onto this one, then sets the test-email address to the login and
' resets the two fixed flags. WritePreferences trims the text fields, makes sure the file exists
' and is not read-only, and then serializes this instance. GetUrl picks a server base address from
' three flags in a fixed priority order. MoveOldPrefsFiles copies files from an older folder only
' when the new ones are absent, so calling it before ReadPreferences lets the first read pick up
' the older settings. A certificate policy class accepts a server certificate only when no problem
' code is reported.
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Environment
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' XmlSerializer writes every public field, but ReadPreferences copies fields one by one, so a new
''' field must also be added to that copy list or it will be lost on each read.
''' </summary>
<Serializable()> _
Public Class MGPreferences

    Public MGLogin As String = ""
    Public MGPassword As String = ""
    Public MGSendTestEmailsTo As String = ""
    ''' <summary>
    ''' These two flags are still written to the file, but ReadPreferences never copies them from it
    ''' and always resets them to True and False.
    ''' </summary>
    Public MGAddImageBugs As Boolean = True     ' removed from Preferences
    Public MGAddOptOutLinks As Boolean = False  ' removed from Preferences
    Public MGSendViaMGSMTP As Boolean = False
    Public MGHaveEverLoggedIn As Boolean = False
    Public MGLeaveInDrafts As Boolean = False
    ''' <summary>
    ''' GetUrl checks these flags in order: app server first, then staging, otherwise dev. For
    ''' example, app False and staging True gives the staging URL, and all three False gives the dev
    ''' URL.
    ''' </summary>
    Public MGDebugUseAppServer As Boolean = True
    Public MGDebugUseStagingServer As Boolean = False
    Public MGDebugUseDevServer As Boolean = False
    Public MGDebugPhpServerAccount As String = "dev"

    ''' <summary>
    ''' The servers' addresses, kept in the preferences file like the flags that choose one.
    ''' GetUrl replaces #account# with MGDebugPhpServerAccount.
    ''' </summary>
    Public MGDebugUrl As String = "https://php.dev-server.example/#account#/"
    Public MGStagingUrl As String = "https://staging.app-server.example/"
    Public MGDeployUrl As String = "https://www.app-server.example/"

    '----------------------------------------------------------------------------------------------------
    Public Sub New()

    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Sub ReadPreferences()

        Dim theMGPreferences As MGPreferences
        ' GetPrefsFile goes through GetPrefsFolder, so even a read creates the settings folder if
        ' it is missing.
        Dim thePreferencesFile As String = GetPrefsFile()

        If File.Exists(thePreferencesFile) Then
            Dim PreferencesStream As New StreamReader(thePreferencesFile)
            ' Deserialize builds a fresh instance through the parameterless constructor, so any
            ' element missing from the file keeps its declared default, and that default is what
            ' gets copied below.
            Dim xml As New XmlSerializer(Me.GetType)

            Try
                theMGPreferences = DirectCast(xml.Deserialize(PreferencesStream), MGPreferences)
                PreferencesStream.Close()
            Catch ex As Exception
                PreferencesStream.Close()
                ' After a parse failure Exit Sub skips both the field copy and the overrides at
                ' the end, so this instance keeps whatever values it had.
                MGErrorBox(ex.Message & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@vendor.example.", Nothing)
                Exit Sub
            End Try

            ' MGAddImageBugs and MGAddOptOutLinks are deliberately left out here; they are set
            ' after the End If.
            MGLogin = theMGPreferences.MGLogin
            MGPassword = theMGPreferences.MGPassword
            MGSendTestEmailsTo = theMGPreferences.MGSendTestEmailsTo
            MGSendViaMGSMTP = TestBooleanValue(theMGPreferences.MGSendViaMGSMTP, False)
            MGHaveEverLoggedIn = TestBooleanValue(theMGPreferences.MGHaveEverLoggedIn, False)
            MGLeaveInDrafts = TestBooleanValue(theMGPreferences.MGLeaveInDrafts, False)
            MGDebugUseAppServer = TestBooleanValue(theMGPreferences.MGDebugUseAppServer, True)
            MGDebugUseStagingServer = TestBooleanValue(theMGPreferences.MGDebugUseStagingServer, False)
            MGDebugUseDevServer = TestBooleanValue(theMGPreferences.MGDebugUseDevServer, False)
            MGDebugPhpServerAccount = theMGPreferences.MGDebugPhpServerAccount
            MGDebugUrl = theMGPreferences.MGDebugUrl
            MGStagingUrl = theMGPreferences.MGStagingUrl
            MGDeployUrl = theMGPreferences.MGDeployUrl

            theMGPreferences = Nothing
            xml = Nothing
            PreferencesStream = Nothing
        End If

        ' we can't wipe these out before we read the preferences because if they aren't actually stored in the file then
        ' the preferences dialog will show the wrong values
        MGSendTestEmailsTo = MGLogin
        ' This runs whether or not a file was found, so a first run also gets these fixed values.
        MGAddImageBugs = True
        MGAddOptOutLinks = False
    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Function TestBooleanValue(ByVal value As Boolean, ByVal defaultValue As Boolean)

        ' the primary point of this test is to show that we haven't gotten a valid value from the serialization
        If (value = True Or value = False) Then
            Return value
        Else
            Return defaultValue
        End If

    End Function

    '----------------------------------------------------------------------------------------------------
    Function PrefsComplete() As Boolean
        ' All three text fields must be non-empty. Because ReadPreferences copies MGLogin into
        ' MGSendTestEmailsTo, after a read the third test gives the same answer as the first; for
        ' example, login "a" with password "" returns False.
        If MGLogin = "" Or MGPassword = "" Or MGSendTestEmailsTo = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Sub WritePreferences()

        ' Trimming happens before the write, so this instance itself is changed too, not only the
        ' saved copy.
        MGLogin = MGLogin.Trim()
        MGPassword = MGPassword.Trim()
        MGSendTestEmailsTo = MGSendTestEmailsTo.Trim()
        MGDebugPhpServerAccount = MGDebugPhpServerAccount.Trim()

        Dim thePreferencesFile As String = GetPrefsFile()
        If Not File.Exists(thePreferencesFile) Then
            Try
                ' CreateNew throws if the file already exists or cannot be made. The error is
                ' ignored, and the existence check that follows decides what happens.
                Dim aFile As New FileStream(thePreferencesFile, FileMode.CreateNew, FileAccess.Write, FileShare.None)
                aFile.Close()
            Catch ex As Exception
            End Try
        End If

        If Not File.Exists(thePreferencesFile) Then
            MGErrorBox("Unable to create ValvoZo preferences file:" & vbCrLf & vbCrLf & "   " & thePreferencesFile & vbCrLf & vbCrLf & "Please contact support@vendor.example.", Nothing)
            Exit Sub
        End If

        ' And masks the attribute flags, and the nonzero result converts to True when the ReadOnly
        ' bit is set.
        If File.GetAttributes(thePreferencesFile) And FileAttributes.ReadOnly Then
            MGErrorBox("ValvoZo preferences file is not writable:" & vbCrLf & vbCrLf & "   " & thePreferencesFile & vbCrLf & vbCrLf & "Please contact support@vendor.example.", Nothing)
            Exit Sub
        End If

        Dim PreferencesStream As StreamWriter = Nothing
        Try
            ' This StreamWriter constructor overwrites any existing contents instead of appending,
            ' so the file ends up holding only this instance's XML.
            PreferencesStream = New StreamWriter(thePreferencesFile)
            Dim xml As New XmlSerializer(Me.GetType)
            xml.Serialize(PreferencesStream, Me)
            PreferencesStream.Close()
            xml = Nothing
            PreferencesStream = Nothing
        Catch ex As Exception
            ' The writer may be Nothing if its constructor threw; otherwise it is closed so the
            ' file handle is released before the error is shown.
            If PreferencesStream IsNot Nothing Then PreferencesStream.Close()
            MGErrorBox(ex.Message & vbCrLf & vbCrLf & "Please make the necessary changes and try again, or contact support@vendor.example.", Nothing)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Function GetUrl(ByVal phpFile As String) As String
        Dim theUrl As String

        If MGDebugUseAppServer Then
            theUrl = MGDeployUrl

        ElseIf MGDebugUseStagingServer Then
            theUrl = MGStagingUrl

        Else
            theUrl = MGDebugUrl
            ' Replace substitutes every occurrence; with account "qa", a "#account#/" segment
            ' becomes "qa/". Only the dev URL goes through this substitution.
            theUrl = theUrl.Replace("#account#", MGDebugPhpServerAccount)
        End If

        ' phpFile is appended as given. The default base URLs end in a slash, so a name such as
        ' "login.php" should be passed without a leading one.
        theUrl &= phpFile
        Return theUrl
    End Function

    '----------------------------------------------------------------------------------------------------
    Private Function GetPrefsFolder() As String
        Dim theFolder As String

        ' ApplicationData resolves to the current user's roaming application-data folder.
        Dim theUserProfile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        theFolder = theUserProfile & "\ValvoZo"

        If Not Directory.Exists(theFolder) Then
            ' This runs on every path lookup, so any method that needs a path also creates the
            ' folder if it is missing.
            Directory.CreateDirectory(theFolder)
        End If

        Return theFolder
    End Function

    '----------------------------------------------------------------------------------------------------
    Private Function GetPrefsFile() As String
        Dim theFolder As String = GetPrefsFolder()
        Dim theFile As String = theFolder & "\SG_Outlook_Plugin_Preferences.xml"
        Return theFile
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function GetDebugFile() As String
        Dim theFolder As String = GetPrefsFolder()
        Dim theFile As String = theFolder & "\SG_Outlook_Plugin_Debug.txt"
        Return theFile
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Sub DeletePrefsFiles()
        Dim thePrefsFile As String = GetPrefsFile()
        If File.Exists(thePrefsFile) Then
            ' Only files that exist are deleted; the folder itself is kept.
            File.Delete(thePrefsFile)
        End If

        Dim theDebugFile As String = GetDebugFile()
        If File.Exists(theDebugFile) Then
            File.Delete(theDebugFile)
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Sub MoveOldPrefsFiles()
        Dim theOldFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        theOldFolder &= "\EldaNix"
        ' Without the old folder there is nothing to move, and the method returns without touching
        ' the new folder.
        If Not Directory.Exists(theOldFolder) Then Exit Sub

        Dim theOldPreferencesFile As String = theOldFolder & "\MG_Outlook_Plugin_Preferences.xml"
        Dim theOldDebugFile As String = theOldFolder & "\MG_Outlook_Plugin_Debug.txt"

        ' everything below here is Kosher for moving regardless of the version being installed, in case the user
        ' installs, then uninstalls, then reinstalls an older version

        Dim theNewFolder As String = GetPrefsFolder()
        ' GetPrefsFolder has just tried to create the folder, and this check reports when it still
        ' is not there.
        If Not Directory.Exists(theNewFolder) Then
            MGErrorBox("Unable to create ValvoZo preferences directory:" & vbCrLf & vbCrLf & "   " & theNewFolder & vbCrLf & vbCrLf & "Please contact support@vendor.example.", Nothing)
            Exit Sub
        End If

        Dim theNewPreferencesFile As String = GetPrefsFile()
        Dim theNewDebugFile As String = GetDebugFile()

        If Not File.Exists(theNewPreferencesFile) AndAlso File.Exists(theOldPreferencesFile) Then
            ' File.Copy without overwrite leaves the old file in place. Because the guard skips an
            ' existing new file, repeated calls never replace current settings.
            File.Copy(theOldPreferencesFile, theNewPreferencesFile)
        End If

        If Not File.Exists(theNewDebugFile) AndAlso File.Exists(theOldDebugFile) Then
            File.Copy(theOldDebugFile, theNewDebugFile)
        End If
    End Sub

End Class

''' <summary>
''' Implements the ICertificatePolicy hook that ServicePointManager calls for each server
''' certificate.
''' </summary>
Public Class AcceptAllCertificateValidation
    Implements ICertificatePolicy

    Public Overridable Function CheckValidationResult(ByVal srvPoint As ServicePoint, ByVal certificate As X509Certificate, _
                      ByVal request As WebRequest, ByVal certificateProblem As Integer) As Boolean _
                      Implements ICertificatePolicy.CheckValidationResult

        ' A problem code of zero means no problem was reported, so the certificate is accepted;
        ' any nonzero code, for example &H800B0101, returns False and rejects it.
        If certificateProblem = &H0 Then Return True Else Return False

    End Function

End Class
