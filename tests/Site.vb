''' <summary>
''' A temp copy of src/ served by serve.sh on a free port, with the test's own data: an empty
''' counter, both buttons shown, a licence for another school, and the database made from
''' semesterweb.sql followed by the test's own SQL.
''' </summary>
Public Class Site
    Implements IDisposable

    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly url As String
    Private ReadOnly server As Process

    Public Sub New(ByVal sql As String)
        Dim source As String = Path.Combine(Root, "src")
        For Each name As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            If name.Contains("/obj/") OrElse name.EndsWith(".accdb") Then Continue For
            Dim copy As String = Folder & name.Substring(source.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(name, copy)
        Next
        File.WriteAllText(Path.Combine(Folder, "nCounter.txt"), "")
        File.WriteAllText(Path.Combine(Folder, "language.txt"), "11")
        File.WriteAllText(Path.Combine(Folder, "SchoolLicense.txt"), "1" & vbLf & "2" & vbLf & "3" & vbLf & "4" & vbLf & "Other School" & vbLf & "999")
        Dim sqlite As Process = Process.Start(New ProcessStartInfo("sqlite3", Path.Combine(Folder, "semesterweb.accdb")) With {.UseShellExecute = False, .RedirectStandardInput = True})
        sqlite.StandardInput.Write(File.ReadAllText(Path.Combine(Folder, "semesterweb.sql")) & sql)
        sqlite.StandardInput.Close()
        sqlite.WaitForExit()

        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        url = "http://127.0.0.1:" & port & "/"
        server = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "serve.sh") & " " & Folder & " " & port) With {.UseShellExecute = False})
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(60)
        Do
            Try
                GetPage("language.txt")
                Exit Do
            Catch ex As WebException When DateTime.Now < giveUp
                Threading.Thread.Sleep(500)
            End Try
        Loop
    End Sub

    Public Function GetPage(ByVal page As String) As String
        Using web As New WebClient() With {.Encoding = Text.Encoding.UTF8}
            Return web.DownloadString(url & page)
        End Using
    End Function

    ''' <summary>
    ''' Posts Default.aspx back as a browser would, with the view state and event validation of a
    ''' first load, the two text boxes and the named button.
    ''' </summary>
    Public Function LogIn(ByVal button As String, ByVal id As String, ByVal birthday As String) As String
        Dim page As String = GetPage("Default.aspx")
        Dim form As New Specialized.NameValueCollection()
        For Each field As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            form(field) = Regex.Match(page, "id=""" & field & """ value=""([^""]*)""").Groups(1).Value
        Next
        form("TextBox1") = id
        form("TextBox2") = birthday
        form(button) = button
        Using web As New WebClient()
            Return Text.Encoding.UTF8.GetString(web.UploadValues(url & "Default.aspx", form))
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", server.Id.ToString()).WaitForExit()
        server.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class
