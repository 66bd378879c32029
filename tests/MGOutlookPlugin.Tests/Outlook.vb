Imports System.Net
Imports System.Threading
Imports Microsoft.Office.Interop.Outlook
Imports MGOutlookPlugin

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the stand-in Outlook (stubs/OfficeHost) in this process with 002 installed through its
''' shim, on a script of user commands, against the stand-in server that
''' .ci/start/40-salesgeniusserver.sh starts (127.0.0.1:8642, account tester@example.com/secret).
''' Preferences, debug file and registry live in a folder of this run.
''' </summary>
Public Module Outlook
    Public Const ServerUrl As String = "http://127.0.0.1:8642/"
    Private ReadOnly Home As String = MakeHome()

    Private Function MakeHome() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mg-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dir)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(dir, "registry"))
        Return dir
    End Function

    ''' <summary>Writes the preferences file, pointed at the stand-in server, and drops the debug file.</summary>
    Public Sub Prefs(Optional ByVal login As String = "tester@example.com", Optional ByVal password As String = "secret", Optional ByVal smtp As Boolean = False)
        Dim p As New MGPreferences()
        p.MGLogin = login
        p.MGPassword = password
        p.MGSendViaMGSMTP = smtp
        p.MGDeployUrl = ServerUrl
        p.WritePreferences()
        File.Delete(p.GetDebugFile())
    End Sub

    ''' <summary>Starts Outlook with 002, carries out the commands, quits, and returns what the host printed.</summary>
    Public Function Run(ByVal ParamArray commands() As String) As String
        Return Host(commands, "")
    End Function

    Public Function Host(ByVal commands() As String, ByVal options As String) As String
        Dim script As String = Path.Combine(Home, Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(script, commands)
        Dim log As New StringWriter()
        OfficeHost.Host.Out = log
        Dim dir As String = Path.GetDirectoryName(GetType(AddinModule).Assembly.Location)
        Dim args As New List(Of String)(options.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        args.AddRange(New String() {"--script", script, Path.Combine(dir, "MGOutlookPluginShim.dll"), Path.Combine(dir, "MGOutlookPlugin.dll")})
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    OfficeHost.Program.Main(args.ToArray())
                                Catch ex As ThreadAbortException
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        ' Under Mono the message loop of a thread other than the first keeps running after
        ' Outlook has closed, so the run ends with Outlook's own last line and the loop is ended
        ' (its idle events would answer the next run's commands).
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Dim waited As Integer = 0
        Do Until t.Join(100) OrElse Printed(log).Contains("Outlook closed") OrElse waited > 1200
            waited += 1
        Loop
        If t.IsAlive Then
            t.Abort()
            t.Join(5000)
        End If
        Assert.Null(failure)
        Assert.True(waited <= 1200, "Outlook did not quit:" & vbLf & log.ToString())
        Return log.ToString()
    End Function

    ''' <summary>What the host has printed so far; it prints on its own thread, holding the lock of its output.</summary>
    Private Function Printed(ByVal log As StringWriter) As String
        SyncLock log
            Return log.ToString()
        End SyncLock
    End Function

    ''' <summary>A host command that opens a new mail; the HTML goes in as one argument.</summary>
    Public Function NewMail(ByVal recipients As String, ByVal subject As String, ByVal html As String) As String
        Return "new To=""" & recipients & """ Subject=""" & subject & """ html=""" & html.Replace("""", """""") & """"
    End Function

    Public Function Folder(ByVal kind As OlDefaultFolders) As Items
        Return OfficeHost.Host.Current.Application.Session.GetDefaultFolder(kind).Items
    End Function

    Public Function DebugFile() As String
        Return File.ReadAllText(New MGPreferences().GetDebugFile())
    End Function

    ''' <summary>What the stand-in server keeps (.ci/start/40-salesgeniusserver.sh gives it this folder).</summary>
    Public Function ServerData() As String
        Return File.ReadAllText("/tmp/salesgenius-data/salesgenius.xml")
    End Function

    Public Function Fetch(ByVal url As String) As String
        Return New WebClient().DownloadString(url)
    End Function

    Public Function Unique(ByVal name As String) As String
        Return name & "-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.org"
    End Function
End Module
