' Watches chosen Outlook folders and, as each new mail arrives, saves its file attachments to a
' disk folder, puts a reference attachment in place of each one, and saves the mail. At startup it
' finds its own DLL location and checks the trial state. It then reads the list of
' folder/save-path pairs from pref.bin next to the DLL and connects one FolderItemEventHandler per
' pair; each handler forwards ItemAdd to ActiveFolder_ItemReceived. The Preferences button opens a
' folder-selection dialog with the pairs and then rebuilds the handlers, and the Disable button
' toggles a flag checked on every arrival. On shutdown the pairs are written back to pref.bin, the
' handlers are disconnected and the shared Application reference is released. The shared members
' GetFolderFromFullPath and ManualInvoke rely on oMapi, which only startup sets.
Imports ObroVik.MSO
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel
Imports System.Windows.Forms

<GuidAttribute("FEC11597-634B-4918-8821-C123B4B57292"), _
ProgIdAttribute("AttachAutoSaver.AddinModule"), _
System.ComponentModel.RunInstaller(True)> _
Public Class AddinModule
    Inherits ObroVik.MSO.OBDELIXAddinModule

#Region " MSO Wizard's Components "
    Friend WithEvents ObdelixCommandBar1 As ObroVik.MSO.OBDELIXCommandBar
#End Region
    ''' <summary>
    ''' FolderItemEventHandler objects currently connected, kept so RemoveFolderHandlers can
    ''' disconnect them; it is created only when startup gets past the trial check.
    ''' </summary>
    Private olHandledFolders As ArrayList
    ''' <summary>
    ''' When True, ActiveFolder_ItemReceived returns without touching the mail; it starts False to
    ''' match the Disable button's initial down state.
    ''' </summary>
    Private disabled As Boolean = False

    'Do not release this object:  static for now - the Application object reference
    'we get from an ActiveFolder Folder Item Eventhandler or receive whenever Mapi
    'connects must be the same and it is not necessary to get a new one for each 
    'ActiveFolder NewItem event
    Private Shared oMapi As Outlook.Application

    'Note: We are not using the AssemblyPath object from MSO MustRegister atribute
    ' because we prefer to have serialization path the same path as the dll

    Private assemblyPath As String
    ''' <summary>
    ''' Full path of pref.bin in the DLL's directory, set at startup and shared by
    ''' SerializePairHolder and DeserializePairHolder.
    ''' </summary>
    Private serializePath As String
    ''' <summary>
    ''' Folder/save-path pairs; Nothing until startup reads them or creates an empty holder, and
    ''' cleared at shutdown after being written.
    ''' </summary>
    Public pairHolder As PairHolder

    ''' <summary>
    ''' When True, startup returns early, leaving olHandledFolders, oMapi and pairHolder unset, and
    ''' shutdown skips saving and cleanup.
    ''' </summary>
    Private trialPeriodExpired As Boolean
    Private IsLicensedVersion As Boolean

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ObdelixCommandBarPopup1 As ObroVik.MSO.OBDELIXCommandBarPopup
    Friend WithEvents ObdelixCmdBarBtn_Preferences As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents ObdelixCmdBarBtn_Disable As ObroVik.MSO.OBDELIXCommandBarButton

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ObdelixCommandBar1 = New ObroVik.MSO.OBDELIXCommandBar(Me.components)
        Me.ObdelixCommandBarPopup1 = New ObroVik.MSO.OBDELIXCommandBarPopup(Me.components)
        Me.ObdelixCmdBarBtn_Preferences = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.ObdelixCmdBarBtn_Disable = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        '
        'ObdelixCommandBar1
        '
        Me.ObdelixCommandBar1.CommandBarName = "Attachment Saver"
        Me.ObdelixCommandBar1.CommandBarTag = "90ab6fba-b382-4167-af8b-6a30f3162c44"
        Me.ObdelixCommandBar1.Controls.Add(Me.ObdelixCommandBarPopup1)
        Me.ObdelixCommandBar1.Description = "Fernwood Attachment Auto Saver"
        Me.ObdelixCommandBar1.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaOutlook
        Me.ObdelixCommandBar1.UseForRibbon = True
        Me.ObdelixCommandBar1.UpdateCounter = 12
        '
        'ObdelixCommandBarPopup1
        '
        Me.ObdelixCommandBarPopup1.BeginGroup = True
        Me.ObdelixCommandBarPopup1.Caption = "Attachment Saver"
        Me.ObdelixCommandBarPopup1.Controls.Add(Me.ObdelixCmdBarBtn_Preferences)
        Me.ObdelixCommandBarPopup1.Controls.Add(Me.ObdelixCmdBarBtn_Disable)
        Me.ObdelixCommandBarPopup1.ControlTag = "04974433-8d16-43bd-9958-561f382b0c84"
        Me.ObdelixCommandBarPopup1.DescriptionText = "Fernwood Attachment Auto Saver"
        Me.ObdelixCommandBarPopup1.Tag = "Attachment Saver"
        Me.ObdelixCommandBarPopup1.TooltipText = "Attachment Auto Saver"
        Me.ObdelixCommandBarPopup1.UpdateCounter = 7
        '
        'ObdelixCmdBarBtn_Preferences
        '
        Me.ObdelixCmdBarBtn_Preferences.Caption = "Preferences..."
        Me.ObdelixCmdBarBtn_Preferences.ControlTag = "40d94957-c92f-4f8b-9990-896fc7131a63"
        Me.ObdelixCmdBarBtn_Preferences.DescriptionText = "Open Auto Saver Dialog"
        Me.ObdelixCmdBarBtn_Preferences.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObdelixCmdBarBtn_Preferences.Tag = "ObdelixCmdBarBtn_Preferences"
        Me.ObdelixCmdBarBtn_Preferences.TooltipText = "Open Auto Saver Dialog"
        Me.ObdelixCmdBarBtn_Preferences.UpdateCounter = 9
        '
        'ObdelixCmdBarBtn_Disable
        '
        Me.ObdelixCmdBarBtn_Disable.Caption = "Select to Disable AutoSave"
        Me.ObdelixCmdBarBtn_Disable.ControlTag = "31416b0f-a6b7-4cb7-bafe-406998b2d444"
        Me.ObdelixCmdBarBtn_Disable.DescriptionText = "Toggle Auto Enabled"
        Me.ObdelixCmdBarBtn_Disable.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObdelixCmdBarBtn_Disable.State = ObroVik.MSO.OBDELIXMsoButtonState.msoButtonDown
        Me.ObdelixCmdBarBtn_Disable.Tag = "ObdelixCmdBarBtn_Disable"
        Me.ObdelixCmdBarBtn_Disable.TooltipText = "Toggles Auto Enabled/Disabled"
        Me.ObdelixCmdBarBtn_Disable.UpdateCounter = 34
        '
        'AddinModule
        '
        Me.AddinName = "AttachAutoSaver"
        Me.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaOutlook

    End Sub

    ''' <summary>
    ''' Creates the container lazily, so the framework always gets a non-null container even if it
    ''' asks before InitializeComponent has run.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function

    ' Register the OBDELIX COM Add-in
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub AddinRegister(ByVal t As System.Type)
        ' The COM register/unregister attributes make these run when the assembly is registered or
        ' unregistered for COM; both hand the type to the framework's shared routines.
        ObroVik.MSO.OBDELIXAddinModule.OBDELIXRegister(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub AddinUnregister(ByVal t As System.Type)
        ObroVik.MSO.OBDELIXAddinModule.OBDELIXUnregister(t)
    End Sub

    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

#Region " ObroVik Add-in Module Implementation "
    ''' <summary>
    ''' Only builds the command bar controls; Outlook work waits for AddinStartupComplete.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Casts HostApplication to the _Application interface; OutlookHost below does the same cast to
    ''' the Application type that oMapi holds.
    ''' </summary>
    Public ReadOnly Property OutlookApp() As Outlook._Application
        Get
            Return CType(Me.HostApplication, Outlook._Application)
        End Get
    End Property

    ''' <summary>
    ''' Button down means autosave is on. The button starts msoButtonDown, so the first click sets
    ''' it up and sets disabled to True, and a second click restores both. sender is a late-bound
    ''' Object, so State and Caption resolve at run time.
    ''' </summary>
    Private Sub ObdelixCmdBarBtn_Disable_Click(ByVal sender As Object) Handles ObdelixCmdBarBtn_Disable.Click

        If sender.state = ObroVik.MSO.OBDELIXMsoButtonState.msoButtonUp Then
            sender.State = ObroVik.MSO.OBDELIXMsoButtonState.msoButtonDown
            sender.Caption = "Select to Disable AutoSave"
            Me.disabled = False
        Else
            sender.State = ObroVik.MSO.OBDELIXMsoButtonState.msoButtonUp
            sender.Caption = "Select to Enable AutoSave"
            Me.disabled = True
        End If

    End Sub

    ''' <summary>
    ''' Uses oMapi, so startup must have run. After the dialog closes, the handlers are removed
    ''' before being re-added from pairHolder; reversing the order would disconnect the new handlers
    ''' too, and skipping removal would leave the old ones connected alongside them.
    ''' </summary>
    Private Sub ObdelixCmdBarBtn_Preferences_Click(ByVal sender As Object) Handles ObdelixCmdBarBtn_Preferences.Click
        Dim f As frmFolderSelection
        Dim folders As Outlook.Folders
        folders = AddinModule.oMapi.GetNamespace("MAPI").Folders
        f = New frmFolderSelection(folders, Me.pairHolder)
        f.ShowDialog()
        RemoveFolderHandlers()
        AddFolderEventHandlers()
        f = Nothing
    End Sub

    Public Function OutlookHost() As Outlook.Application
        Dim theApp As Outlook.Application
        theApp = CType(Me.HostApplication, Outlook.Application)
        Return theApp
    End Function

    Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinStartupComplete

        ' assemblyPath must be set before the trial check, since RemainingTrialTime derives the
        ' trial start from this directory.
        Me.assemblyPath = System.Reflection.Assembly.GetExecutingAssembly().Location

        ' pref.bin is kept next to the DLL.
        Me.serializePath = Path.Combine(Path.GetDirectoryName(assemblyPath), "pref.bin")

        Me.SetIsLicensedVersion()
        Me.SetTrialPeriodExpired()
        If trialPeriodExpired Then
            Return
        End If

        olHandledFolders = New ArrayList

        oMapi = Me.OutlookHost()
        oMapi.GetNamespace("MAPI")

        ' When there is no pref.bin, or reading it fails, pairHolder stays Nothing and an empty
        ' holder is created with no handlers; otherwise one handler per stored pair is connected.
        Me.DeserializePairHolder()
        If pairHolder Is Nothing Then
            pairHolder = New PairHolder
        Else
            Try
                AddFolderEventHandlers()
            Catch ex As Exception
                MessageBox.Show("AddEventhandlers raised: " & ex.Message)
            End Try
        End If

    End Sub

    Private Sub SetIsLicensedVersion()
        Me.IsLicensedVersion = True
    End Sub

    ''' <summary>
    ''' A licensed copy never expires. Otherwise the remaining ticks decide: negative means expired,
    ''' with a notice. Any other value shows a message with the days left.
    ''' </summary>
    Private Sub SetTrialPeriodExpired()
        Dim result As String

        ' if IsLicensedVersion is true then we know we will have to wait
        ' until the next version release for someone using this version to
        ' transfer to a registered version

        If Me.IsLicensedVersion = True Then
            trialPeriodExpired = False
        Else
            Dim remainingTrialTime As Long
            remainingTrialTime = Me.RemainingTrialTime(assemblyPath)
            If remainingTrialTime < 0 Then
                trialPeriodExpired = True
                ShowTrialHasExpired()
            Else
                ' Trial time remaining:
                trialPeriodExpired = False

                Dim dayCount As Integer
                ' CInt rounds half to even: 36 hours left is 1.5 days and shows as 2, and 12 hours
                ' is 0.5 and shows as 0.
                dayCount = CInt((remainingTrialTime / TimeSpan.TicksPerDay))
                result = "This is a fully functional trial version of Attachment Auto Saver. "
                result += "It is for evaluation purposes. If you wish to use the program beyond "
                result += "the evaluation period, you are expected to purchase a licensed version. "
                result += "Please check the program's documentation for purchasing details"
                result += ControlChars.CrLf + ControlChars.CrLf
                result += "Trial Period will expire in " & dayCount.ToString() & " days. "
                MessageBox.Show(result, "Attachment Auto Saver", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    Private Sub ShowTrialHasExpired()

        Dim result As String
        result = "The trial period for Attachment Auto Saver as expired. "
        result += "If you wish to continue using this program you will need to "
        result += "purchase a licensed version from Fernwood Software. If you "
        result += "believe this message is in error contact us at support@fernwood.example "
        MessageBox.Show(result, "Attachment Auto Saver", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    ''' <summary>
    ''' A SmartBinder is set as the formatter's Binder, so type resolution during the read goes
    ''' through it. Any failure is reported and leaves pairHolder as it was. The Finally closes the
    ''' stream whether or not the read succeeded.
    ''' </summary>
    Private Sub DeserializePairHolder()

        Dim formatter As New BinaryFormatter
        formatter.Binder = New SmartBinder
        Dim stream As FileStream

        Try
            If File.Exists(Me.serializePath) Then
                stream = New FileStream(Me.serializePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim tmpPairHolder As PairHolder = CType(formatter.Deserialize(stream), PairHolder)
                pairHolder = tmpPairHolder
                stream.Close()
            End If
        Catch
            MessageBox.Show("Error occurred in DeserializePairHolder")
        Finally
            If Not stream Is Nothing Then
                stream.Close()
            End If
            stream = Nothing
            formatter.Binder = Nothing
            formatter = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The trial ends 15 days after the creation time of the DLL's directory, and the result is in
    ''' ticks, negative once that moment has passed. For example, a directory created 10 days ago
    ''' leaves about 5 days of ticks.
    ''' </summary>
    Private Function RemainingTrialTime(ByVal assemblyPath As String) As Long

        Dim directoryPath As String = Path.GetDirectoryName(assemblyPath)
        Dim directoryCreationDate As DateTime = Directory.GetCreationTime(directoryPath)
        Dim licenseExpiration As DateTime = directoryCreationDate.AddDays(15)

        Return (licenseExpiration.Ticks - DateTime.Now.Ticks)
    End Function

    'Loads the MAPI folder for each pair, connects a FolderItemEventHandler to it
    'and adds the handler object to the collection
    'Outlook.MAPIFolder and Outlook.Folder are the same Com Interop object
    Private Sub AddFolderEventHandlers()
        Dim i As Integer
        Dim numFolders As Integer
        Dim folderObj As Outlook.MAPIFolder = Nothing
        Dim savePath As String
        Dim folderPath As String

        ' Pairs are handled in order. A folder path that resolves to Nothing is skipped with no
        ' message, while an exception from the lookup or ConnectTo is shown and the loop moves on
        ' to the next pair.
        numFolders = pairHolder.pairs.Count()
        For i = 0 To numFolders - 1
            folderPath = CType(pairHolder.pairs(i), Pair).olFolderPath
            savePath = CType(pairHolder.pairs(i), Pair).savePath

            'Add handlers for the outlook folder if it is picked
            Try
                GetFolderFromFullPath(folderPath, folderObj)
                If Not folderObj Is Nothing Then
                    Dim eventHandler As FolderItemEventHandler = New FolderItemEventHandler(Me)
                    eventHandler.FolderName = folderPath
                    eventHandler.SavePath = savePath
                    ' Once ConnectTo returns, the local folder reference is released and set to
                    ' Nothing, so the Finally below does not release it a second time.
                    eventHandler.ConnectTo(folderObj, True)
                    ObroVik.MSO.Globals.ReleaseComObject(folderObj)
                    folderObj = Nothing
                    olHandledFolders.Add(eventHandler)
                    eventHandler = Nothing
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                ' This second message appears only when the failure came before any folder was
                ' found.
                If folderObj Is Nothing Then
                    MessageBox.Show("Attachment Auto Saver can not find the Outlook folder: " & _
                            folderPath & "\")
                End If
            Finally
                If (Not (folderObj Is Nothing)) Then
                    ObroVik.MSO.Globals.ReleaseComObject(folderObj)
                End If
            End Try
        Next
    End Sub

    'We send in the text path and this procedure populates the mapi folder obj for the last
    'item in the string - added check to make sure not a top level that is already populated
    'as otherwise the open folder obj reference grows by one for each check
    Public Shared Function GetFolderFromFullPath( _
        ByVal fullPath As String, _
        ByRef folderObj As Outlook.MAPIFolder) _
    As Boolean

        ' The path is split on backslashes: the first segment is looked up among the MAPI
        ' namespace's top-level folders, and each later one in the previous folder's Folders.
        ' "Mailbox\Inbox\Invoices" makes three lookups. The return value is always True; the
        ' result travels through folderObj.
        Dim folderString As String = fullPath.Trim()
        Dim pathArray() As String
        pathArray = folderString.Split(New Char() {"\"c})
        Dim truncArrayLength As Integer = pathArray.GetLength(0)
        Dim tmpFolderObj As Outlook.Folders
        Dim i As Integer
        For i = 0 To truncArrayLength - 1
            If i = 0 Then
                tmpFolderObj = oMapi.GetNamespace("MAPI").Folders
                folderObj = tmpFolderObj.Item(pathArray(i))
                ObroVik.MSO.Globals.ReleaseComObject(tmpFolderObj)
            Else
                'Dispose of each extra folder object as they add a reference each time
                If Not (folderObj Is Nothing) Then
                    tmpFolderObj = folderObj.Folders
                    ' The parent is released once its Folders collection has been taken, so only
                    ' the last folder found is returned still referenced. The caller owns and must
                    ' release it. If a segment is not found, folderObj is left Nothing.
                    ObroVik.MSO.Globals.ReleaseComObject(folderObj)
                    folderObj = Nothing
                    folderObj = tmpFolderObj.Item(pathArray(i))
                    ObroVik.MSO.Globals.ReleaseComObject(tmpFolderObj)
                End If
            End If
        Next
        GetFolderFromFullPath = True

    End Function

    ''' <summary>
    ''' Reached through FolderItemEventHandler.ProcessItemAdd with that handler's folder and save
    ''' path. Items that are not MailItems fail the cast, are released and ignored, and a mail with
    ''' no attachments is released at once.
    ''' </summary>
    Public Sub ActiveFolder_ItemReceived(ByVal oMail As Object, _
                    ByVal folderPath As String, ByVal savePath As String)

        If trialPeriodExpired And Not IsLicensedVersion Then
            ShowTrialHasExpired()
            Return
        End If

        If disabled = True Then
            Return
        Else
            Dim errorString As String
            Dim tmpAttachment As Outlook.Attachment
            Dim refItem As Outlook.Attachment
            Dim oMailObj As Outlook.MailItem = Nothing
            Dim oAttachments As Outlook.Attachments
            Dim i As Integer
            Dim newFile As String
            Dim missingValue As Object

            Try
                oMailObj = CType(oMail, Outlook.MailItem)
            Catch exc As Exception
                If (Not (oMail Is Nothing)) Then
                    ObroVik.MSO.Globals.ReleaseComObject(oMail)
                End If
                Exit Sub
            End Try

            oAttachments = Nothing
            tmpAttachment = Nothing
            refItem = Nothing
            errorString = Environment.NewLine
            missingValue = Type.Missing
            oAttachments = oMailObj.Attachments

            If (oAttachments.Count() = 0) Then
                ObroVik.MSO.Globals.ReleaseComObject(oAttachments)
                ObroVik.MSO.Globals.ReleaseComObject(oMailObj)
                Exit Sub
            End If

            Dim newFolderPath As String
            newFolderPath = savePath

            ' Walking from Count down to 1 means neither the reference added at the end nor the
            ' deletion at index i shifts an index still to be visited.
            For i = oAttachments.Count() To 1 Step -1
                Try
                    tmpAttachment = oAttachments.Item(i)
                    'ignore reference and embedded attachments, including those already
                    'replaced by a reference to the saved file
                    If Not (tmpAttachment.Type = Outlook.OlAttachmentType.olByReference Or _
                            tmpAttachment.Type = Outlook.OlAttachmentType.olEmbeddeditem) Then

                        ' savePath is joined to the name by plain concatenation, so it must end
                        ' with a separator. With "C:\Saves\" and an existing report.pdf, the new
                        ' file becomes report(1).pdf.
                        newFile = GenerateSaveFileName(newFolderPath, tmpAttachment.FileName)
                        Dim saveFileName As String = newFolderPath & newFile
                        tmpAttachment.SaveAsFile(saveFileName)
                        ' The reference is added and the mail saved before the original is deleted
                        ' and the mail saved again, so the saved file has a reference in the mail
                        ' before the attachment is removed.
                        refItem = oAttachments.Add(saveFileName, Outlook.OlAttachmentType.olEmbeddeditem, _
                                    missingValue, "Reference to " & newFile & " in " & newFolderPath)
                        oMailObj.Save()
                        tmpAttachment.Delete()
                        oMailObj.Save()
                    End If
                Catch ex As Exception
                    ' An error only affects the current attachment: it is shown, its objects are
                    ' released, and the loop continues with the next lower index.
                    MessageBox.Show("Following exception occured (2): " & Environment.NewLine & _
                                ex.Message())
                Finally
                    If (Not (tmpAttachment Is Nothing)) Then
                        ObroVik.MSO.Globals.ReleaseComObject(tmpAttachment)
                    End If
                    If (Not (refItem Is Nothing)) Then
                        ObroVik.MSO.Globals.ReleaseComObject(refItem)
                    End If
                End Try
            Next
            If (Not (oMailObj Is Nothing)) Then
                ObroVik.MSO.Globals.ReleaseComObject(oMailObj)
            End If
            If (Not (oAttachments Is Nothing)) Then
                ObroVik.MSO.Globals.ReleaseComObject(oAttachments)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any directory part of the attachment name is dropped, then "(1)", "(2)" and so on are
    ''' inserted before the extension until no file of that name exists. Only the file name is
    ''' returned; callers prepend the folder.
    ''' </summary>
    Public Shared Function GenerateSaveFileName( _
        ByVal saveFolderPath As String, _
        ByVal fileName As String _
        ) As String
        Dim saveFile As String
        Dim fileNameNoExt As String
        Dim saveFileExtension As String
        Dim i As Integer
        i = 1
        fileName = Path.GetFileName(fileName)
        saveFile = saveFolderPath & fileName
        fileNameNoExt = Path.GetFileNameWithoutExtension(saveFile)
        saveFileExtension = Path.GetExtension(saveFile)
        Do While File.Exists(saveFile)
            fileName = fileNameNoExt & "(" & i.ToString() & ")" & saveFileExtension
            saveFile = saveFolderPath & fileName
            i = i + 1
        Loop
        Return fileName
    End Function

    ''' <summary>
    ''' Runs the same save-and-replace pass over every item already in a folder and returns how many
    ''' attachments were replaced. It is shared and depends on oMapi having been set by startup.
    ''' </summary>
    Public Shared Function ManualInvoke(ByVal olFolderPath As String, ByVal saveFolder As String) As Integer
        Dim i As Integer
        Dim OutlookAttachments As Outlook.Attachment

        Dim olFolder As Outlook.MAPIFolder = Nothing
        GetFolderFromFullPath(olFolderPath, olFolder)
        Dim olMailItem As Outlook.MailItem = Nothing
        OutlookAttachments = Nothing
        Dim count As Integer = 0

        ' The item count is read once before the loop, and items are fetched by 1-based index.
        Dim numItems As Integer = olFolder.Items.Count
        For itemCounter As Integer = 1 To numItems
            Try
                ' A non-mail item fails this cast, and the empty Catch skips it; any attachment
                ' error also abandons the rest of that item.
                olMailItem = CType(olFolder.Items.Item(itemCounter), Outlook.MailItem)
                ''Report e-mails do not seem to have any attachments or reference images at all
                ''so we can not count on some kind of pro-forma type assignment for all e-mails.
                ''(i.e. header image has one attachment and all forwarded e-mails have two) so
                ''to just be safe, just start the For loop at the item count and work backwards
                Dim currItemAttCount As Long = olMailItem.Attachments.Count
                For i = currItemAttCount To 1 Step -1
                    OutlookAttachments = olMailItem.Attachments.Item(i)
                    If Not (OutlookAttachments.Type = Outlook.OlAttachmentType.olByReference Or _
                        OutlookAttachments.Type = Outlook.OlAttachmentType.olEmbeddeditem) Then
                        Dim newFile As String = GenerateSaveFileName(saveFolder, olMailItem.Attachments.Item(i).FileName)
                        Dim refString As String = "Reference to " & newFile & " in " & saveFolder
                        ' Unlike ActiveFolder_ItemReceived, the original is deleted and the mail
                        ' saved before the reference is added.
                        OutlookAttachments.SaveAsFile(saveFolder & newFile)
                        OutlookAttachments.Delete()
                        olMailItem.Save()
                        olMailItem.Attachments.Add(saveFolder & newFile, Outlook.OlAttachmentType.olEmbeddeditem, _
                                                System.Type.Missing, refString)
                        olMailItem.Save()
                        count = count + 1
                    End If
                Next i
            Catch
            Finally
                If (Not (OutlookAttachments Is Nothing)) Then
                    ObroVik.MSO.Globals.ReleaseComObject(OutlookAttachments)
                End If
                If (Not (olMailItem Is Nothing)) Then
                    ObroVik.MSO.Globals.ReleaseComObject(olMailItem)
                End If
            End Try
        Next
        ObroVik.MSO.Globals.ReleaseComObject(olFolder)
        ' After the explicit releases, a forced collection and finalizer wait let the remaining
        ' runtime callable wrappers from the loop be finalized before returning.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        Return count
    End Function

    ''' <summary>
    ''' Skipped entirely when the trial has expired. The pairs are written before pairHolder is
    ''' cleared, then the handlers are disconnected and the shared Application reference is
    ''' released.
    ''' </summary>
    Private Sub AddinModule_AddinBeginShutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinBeginShutdown

        If trialPeriodExpired Then
            Return
        End If

        SerializePairHolder()

        If Not (pairHolder Is Nothing) Then
            pairHolder = Nothing
        End If

        RemoveFolderHandlers()
        If (Not (olHandledFolders Is Nothing)) Then
            olHandledFolders = Nothing
        End If
        If Not (oMapi Is Nothing) Then
            ObroVik.MSO.Globals.ReleaseComObject(oMapi)
        End If
    End Sub

    Private Sub SerializePairHolder()
        ' FileMode.Create replaces any existing pref.bin. A serialization error is shown and
        ' rethrown after the stream is closed in the Finally.
        Dim stream As New FileStream(Me.serializePath, FileMode.Create)
        Dim formatter As BinaryFormatter

        formatter = New BinaryFormatter
        Try
            formatter.Serialize(stream, Me.pairHolder)
        Catch ex As SerializationException
            MessageBox.Show("Can not load active folders due to following exception: " & _
                        Environment.NewLine & ex.Message())
            Throw
        Finally
            If Not formatter Is Nothing Then
                formatter = Nothing
            End If
            If Not stream Is Nothing Then
                stream.Close()
                stream = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Needs olHandledFolders to exist, so it depends on startup having passed the trial check.
    ''' Elements are late-bound, so IsConnected and RemoveConnection resolve at run time; an error
    ''' on one handler is ignored, and clearing the list lets AddFolderEventHandlers start fresh.
    ''' </summary>
    Private Sub RemoveFolderHandlers()

        Dim i As Integer
        Dim numHandlers As Integer = Me.olHandledFolders.Count
        For i = 0 To numHandlers - 1
            Try
                If (Not (Me.olHandledFolders(i) Is Nothing)) Then
                    If CType(Me.olHandledFolders(i).IsConnected, Boolean) Then
                        Me.olHandledFolders(i).RemoveConnection()
                    End If
                    Me.olHandledFolders(i) = Nothing
                End If
            Catch ex As Exception
                'if no connection, do nothing
            End Try
        Next
        Me.olHandledFolders.Clear()

    End Sub
#End Region
End Class
''' <summary>
''' Bound to one folder's items through ConnectTo; it forwards each added item to the owning module
''' with this handler's folder name and save path and ignores changes and removals.
''' </summary>
Public Class FolderItemEventHandler
    Inherits ObroVik.MSO.OBDELIXOutlookItemsEvents
    Private ParentModule As AddinModule
    Public FolderName As String
    Public SavePath As String

    Sub New(ByVal AddinModule As AddinModule)
        MyBase.New(AddinModule)
        ParentModule = AddinModule
    End Sub

    Public Overrides Sub ProcessItemAdd(ByVal Item As Object)
        ParentModule.ActiveFolder_ItemReceived(Item, FolderName, SavePath)
    End Sub

    Public Overrides Sub ProcessItemChange(ByVal Item As Object)
        'Do Nothing
    End Sub

    Public Overrides Sub ProcessItemRemove()
        'Do Nothing
    End Sub

End Class
