Imports System.Net
Imports System.Web
Imports System.IO

Module HTTPRequests


    Public Function GetBaseUrl(Optional ByVal path As String = "")
        ' Gets the base URL for web service calls.
        ' If the path (optional) is specified, gets the URL of that action.

        Dim url As String
        Dim mgPref As New MGPreferences
        mgPref.ReadPreferences()
        If path = "" Then
            url = mgPref.GetUrl("outlook/v1/entryPoint.php")
        ElseIf path = "server" Then
            url = mgPref.GetUrl("")
        Else
            url = mgPref.GetUrl(path)
        End If
        mgPref = Nothing
        GetBaseUrl = url
    End Function

    '-------------------------------------------------------------------------------
    '--- Get seed for calling secure server action -------------------------------
    Public Function GetSeed() As Array

        ' Call the request page with the given arguments
        Dim saData As Array
        saData = SimpleHTTPRequest("GET", "fn=getSeed")

        If saData(1, 3) <> "OK" Then
            saData(1, 1) = "900"
        End If

        GetSeed = saData

    End Function

    Public Function SimpleHTTPRequest(ByVal method As String, ByVal data As String, Optional ByVal saveToDebugFile As Boolean = True) As Array

        ' Call the generic RestRequest Web Service with the given arguments, without
        ' adding any login parameters.

        Dim url As String
        Dim sendArgs As String

        ' Prepare the args for the call and call it!
        Dim baseurl As String
        baseurl = GetBaseUrl()

        If method = "GET" Then
            url = baseurl & "?" & data
            sendArgs = ""
        Else
            url = baseurl
            sendArgs = data
        End If

        SimpleHTTPRequest = MakeHTTPRequest(method, url, sendArgs, saveToDebugFile)

    End Function

    Public Function StandardHTTPRequest(ByVal method As String, ByVal data As String, Optional ByVal saveToDebugFile As Boolean = True) As Array

        ' Call the generic RestRequest Web Service with the given arguments
        ' Add login parameters to the data, except for the testLogin call.

        Dim url As String
        Dim sendArgs As String

        ' Prepare the args for the call
        Dim baseUrl As String
        Dim serverUrl As String
        Dim UserName As String
        Dim Password As String
        Dim UserPasswordMD5 As String
        Dim curVersion As String
        Dim seed As Array

        ' Get base url
        baseUrl = GetBaseUrl()
        serverUrl = GetBaseUrl("server")

        ' Get use login info
        Dim myMG As New MGPreferences
        myMG.ReadPreferences()
        UserName = myMG.MGLogin
        Password = myMG.MGPassword
        myMG = Nothing

        ' Get current version
        curVersion = (System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(4))

        ' Build request string
        sendArgs = "curVersion=" & MyUrlEncode(curVersion) & "&server=" & MyUrlEncode(serverUrl)

        If InStr(data, "fn=testLogin") <> 1 Then

            ' Standard call: add username, password, seed (requires a call to GetSeed())

            sendArgs = sendArgs & "&userName=" & MyUrlEncode(UserName)

            ' Call GetSeed to get a seed from the web server and
            ' encrypt the password using this seed and the MD5 method
            seed = GetSeed()
            If seed(1, 1) = "900" Then  ' couldn't contact server -> stop
                StandardHTTPRequest = seed
                Exit Function
            Else
                UserPasswordMD5 = CreateMD5Password(seed(1, 2) & CreateMD5Password(Password))

                ' Add login details, which are required to check the password
                sendArgs = sendArgs & "&seed=" & MyUrlEncode(seed(1, 2)) & "&userPasswordMD5=" & MyUrlEncode(UserPasswordMD5)
            End If
        End If


        ' Prepare the data for the call and call it!
        If method = "GET" Then
            url = baseUrl & "?" & sendArgs & "&" & data
            sendArgs = ""
        Else
            url = baseUrl
            sendArgs = sendArgs & "&" & data
        End If

        StandardHTTPRequest = MakeHTTPRequest(method, url, sendArgs, saveToDebugFile)

    End Function

    Private Function HideSecrets(ByVal text As String) As String
        ' Masks the password hash before the text is written to the debug file.

        Dim pos As Integer = InStr(text, "userPasswordMD5=")
        If pos = 0 Then
            Return text
        End If

        Dim valueStart As Integer = pos + Len("userPasswordMD5=")
        Dim valueEnd As Integer = InStr(valueStart, text, "&")
        If valueEnd = 0 Then
            Return Left(text, valueStart - 1) & "***"
        End If
        Return Left(text, valueStart - 1) & "***" & Mid(text, valueEnd)
    End Function

    Private Function MakeHTTPRequest(ByVal method As String, ByVal url As String, Optional ByVal postArgs As String = "", Optional ByVal saveToDebugFile As Boolean = True) As Array
        ' url : URL of the executable
        ' postArgs : data to be posted
        ' method : GET or POST

        Dim status As String = "200"
        Dim tempResult, result As String
        Dim resultType As String
        Dim isr As StreamReader
        Dim input As Stream
        Dim ar(1, 3) As String
        Dim byteData As Byte()
        Dim myRequest As System.Net.HttpWebRequest
        Dim myResponse As System.Net.HttpWebResponse
        Dim serverName As String

        tempResult = ""
        result = ""

        If saveToDebugFile Then
            If method = "POST" Then
                WriteToDebugFile(HideSecrets(url & "?" & postArgs), False, True)
            Else
                WriteToDebugFile(HideSecrets(url), False, True)
            End If
        End If

        'Try three times
        Dim success As Boolean = False
        Dim tryIndex As Integer = 1
        Do

            ' Make web service call
            Try

                myRequest = HttpWebRequest.Create(url)
                myRequest.Timeout = MGTimeout * 1000
                myRequest.Method = method
                If method = "POST" Then
                    myRequest.ContentType = "application/x-www-form-urlencoded"
                    If postArgs <> "" Then
                        ' Create byte data
                        byteData = System.Text.Encoding.UTF8.GetBytes(postArgs)

                        ' Insert data
                        myRequest.ContentLength = byteData.Length

                        ' Send data
                        input = myRequest.GetRequestStream()
                        input.Write(byteData, 0, byteData.Length)
                        input.Close()


                    Else
                        myRequest.ContentLength = 0
                    End If
                End If

                ' Get a response back
                myResponse = myRequest.GetResponse()
                Dim headers As WebHeaderCollection
                headers = myResponse.Headers
                serverName = headers.Item("Server")

                input = myResponse.GetResponseStream()

                status = CStr(myResponse.StatusCode)
                isr = New StreamReader(input, System.Text.Encoding.UTF8)
                tempResult = isr.ReadToEnd()

                input.Close()
                myResponse.Close()

                success = True
                Exit Do

            Catch ex As System.Net.WebException

                Dim status2 As System.Net.WebExceptionStatus
                Dim message As String
                Dim webResponse As System.Net.HttpWebResponse

                ' Get WebException status
                status2 = ex.Status

                ' Get the exception message
                message = ex.Message

                If status2 = WebExceptionStatus.ProtocolError Then
                    webResponse = CType(ex.Response, System.Net.HttpWebResponse)

                    ' Get HTTP status
                    status = CStr(webResponse.StatusCode)
                    webResponse.Close()

                ElseIf status2 = WebExceptionStatus.Timeout Then
                    status = "901"
                    tempResult = "Connection timeout. Check your internet connection, and try again."

                Else
                    status = "902"
                    tempResult = "Unspecified network error (status = " & CStr(status2) & " " & message & ")."

                End If

            Finally

                If isr IsNot Nothing Then isr.Close()
                If myResponse IsNot Nothing Then myResponse.Close()
                myRequest = Nothing
                myResponse = Nothing

                input = Nothing
                isr = Nothing
            End Try
            WriteToDebugFile("==> ERROR on MakeHTTPRequest Try = " & CStr(tryIndex) & ": " & status & " " & tempResult, False, True)

            tryIndex = tryIndex + 1

        Loop While tryIndex <= 3

        If Not success Then
            ' Couldn't get response from the server
            serverName = GetBaseUrl("server")

        End If

        ' Write result to log file
        WriteToDebugFile("==> " & status & " " & tempResult, False, True)

        If status = "200" And Left$(tempResult, 4) = "OK: " Then
            tempResult = Mid$(tempResult, 5)
            resultType = "OK"
        ElseIf status = "200" And Left$(tempResult, 7) = "Error: " Then
            tempResult = Mid$(tempResult, 8)
            resultType = "Error"
        Else
            resultType = "Unknown"
        End If

        ar(1, 1) = status
        ar(1, 2) = tempResult
        ar(1, 3) = resultType
        MakeHTTPRequest = ar
    End Function


End Module
