' Local stand-in web service (not a vendor product): answers the MusicBrainz, TMDb and fanart.tv client
' stand-ins of stubs/Libraries from the JSON files in data/, and serves the images and the update files
' (data/images, and data/update under the URL path mmh/) as static files. Bound to 127.0.0.1 only.
' Usage: StubService.exe [--port 8765] [--data <folder>]   (port default: from MMH_STUB_SERVICE_URL, else 8765)
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Program

    Private _Answers As Answers
    Private _DataFolder As String

    Sub Main(args As String())
        Dim lPort As Integer = 8765
        Dim lSetting As String = Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
        Dim lSettingUri As Uri = Nothing
        If Not String.IsNullOrWhiteSpace(lSetting) AndAlso Uri.TryCreate(lSetting.Trim, UriKind.Absolute, lSettingUri) Then lPort = lSettingUri.Port
        _DataFolder = Path.Combine(AppContext.BaseDirectory, "data")
        For i As Integer = 0 To args.Length - 2
            If args(i) = "--port" Then lPort = CInt(args(i + 1))
            If args(i) = "--data" Then _DataFolder = Path.GetFullPath(args(i + 1))
        Next

        Dim lBase As String = $"http://127.0.0.1:{lPort}/"
        _Answers = New Answers(_DataFolder, lBase)
        Using lListener As New HttpListener
            lListener.Prefixes.Add(lBase)
            lListener.Start()
            Console.WriteLine($"StubService listening on {lBase} (data: {_DataFolder})")
            Do
                Dim lContext As HttpListenerContext = lListener.GetContext()
                Task.Run(Sub() Handle(lContext))
            Loop
        End Using
    End Sub

    Private Sub Handle(pContext As HttpListenerContext)
        Dim lRequest = pContext.Request
        Dim lStatus As Integer = 200
        Try
            Dim lPath As String = Uri.UnescapeDataString(lRequest.Url.AbsolutePath).Trim("/"c)
            Dim lAnswer As JToken = _Answers.Find(lPath, lRequest.QueryString)
            If lAnswer IsNot Nothing Then
                Send(pContext, Encoding.UTF8.GetBytes(lAnswer.ToString(Formatting.None)), "application/json; charset=utf-8")
            Else
                Dim lFile As String = StaticFile(lPath)
                If lFile IsNot Nothing Then
                    Send(pContext, File.ReadAllBytes(lFile), ContentType(lFile))
                Else
                    lStatus = 404
                    Send(pContext, Encoding.UTF8.GetBytes("{""error"":""not found""}"), "application/json; charset=utf-8", 404)
                End If
            End If
        Catch ex As Exception
            lStatus = 500
            Try
                Send(pContext, Encoding.UTF8.GetBytes(ex.Message), "text/plain; charset=utf-8", 500)
            Catch
            End Try
        End Try
        Console.WriteLine($"{Date.Now:HH:mm:ss} {lRequest.HttpMethod} {lRequest.Url.PathAndQuery} -> {lStatus}")
    End Sub

    ''' <summary>Images and update files: t/p/&lt;size&gt;/&lt;file&gt; is data/images/tmdb/&lt;file&gt;,
    ''' images/… the same path under data/, mmh/&lt;file&gt; (the program's update files) data/update/&lt;file&gt;.
    ''' Nothing outside those folders.</summary>
    Private Function StaticFile(pPath As String) As String
        Dim lParts = pPath.Split("/"c)
        Dim lRelative As String
        If lParts.Length = 4 AndAlso lParts(0) = "t" AndAlso lParts(1) = "p" Then
            lRelative = Path.Combine("images", "tmdb", lParts(3))
        ElseIf lParts.Length > 1 AndAlso lParts(0) = "images" Then
            lRelative = Path.Combine(lParts)
        ElseIf lParts.Length = 2 AndAlso lParts(0) = "mmh" Then
            lRelative = Path.Combine("update", lParts(1))
        Else
            Return Nothing
        End If
        Dim lRoot As String = Path.GetFullPath(_DataFolder) & Path.DirectorySeparatorChar
        Dim lFull As String = Path.GetFullPath(Path.Combine(lRoot, lRelative))
        If lFull.StartsWith(lRoot) AndAlso File.Exists(lFull) Then Return lFull
        Return Nothing
    End Function

    Private Function ContentType(pFile As String) As String
        Select Case Path.GetExtension(pFile).ToLowerInvariant
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".png" : Return "image/png"
            Case ".txt" : Return "text/plain; charset=utf-8"
            Case ".zip" : Return "application/zip"
            Case Else : Return "application/octet-stream"
        End Select
    End Function

    Private Sub Send(pContext As HttpListenerContext, pBody As Byte(), pContentType As String, Optional pStatus As Integer = 200)
        Using lResponse = pContext.Response
            lResponse.StatusCode = pStatus
            lResponse.ContentType = pContentType
            lResponse.ContentLength64 = pBody.Length
            If pContext.Request.HttpMethod <> "HEAD" Then lResponse.OutputStream.Write(pBody, 0, pBody.Length)
        End Using
    End Sub

End Module
