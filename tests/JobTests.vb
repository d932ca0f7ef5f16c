Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports CookComputing.XmlRpc
Imports Xunit

' Each job through the program's own code, against the blog server stand-in in stubs/BlogServer.
Public Class JobTests
    Private Const Account As String = "YOUR_BLOG_ID" & vbLf & "sampleuser.example" & vbLf
    Private Const TwoPosts As String = "10" & vbTab & "20261201T09:00:00" & vbTab & "Old title" & vbTab & "old post" & vbLf &
        "11" & vbTab & "20261210T09:00:00" & vbTab & "New title" & vbTab & "new & <b>post</b>" & vbLf

    Private Shared Function Mono(ByVal exe As String, ByVal args As String) As ProcessStartInfo
        ' The exe path is quoted so a base directory with spaces stays one argument.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Return info
    End Function

    ' Starts the stand-in on the given blog and sends the program's requests through it.
    Private Shared Function StartServer(ByVal blog As String) As Process
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, blog)
        Dim finder As New TcpListener(IPAddress.Loopback, 0)
        finder.Start()
        Dim port As Integer = CType(finder.LocalEndpoint, IPEndPoint).Port
        finder.Stop()
        Dim server As Process = Process.Start(Mono("BlogServer.exe", port & " """ & file & """"))
        server.StandardOutput.ReadLine()
        ' Process-wide and never reset, so later requests, even for the real blog host, go to this
        ' port after the server has stopped.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
        Return server
    End Function

    Private Shared Sub StopServer(ByVal server As Process)
        server.Kill()
        server.WaitForExit()
    End Sub

    ' Shows Form1 with the stand-in serving the given blog, clicks the named button and returns Label1's text.
    Private Shared Function ClickOn(ByVal blog As String, ByVal button As String) As String
        Dim server As Process = StartServer(blog)
        Try
            Return Click(button)
        Finally
            StopServer(server)
        End Try
    End Function

    ' Shows Form1, clicks the named button and returns Label1's text.
    Private Shared Function Click(ByVal button As String) As String
        Using form As New sblo2wp.Form1
            ' Shown first because PerformClick raises Click only when the button can be selected,
            ' which needs a visible form.
            form.Show()
            CType(form.Controls(button), Button).PerformClick()
            Return form.Controls("Label1").Text
        End Using
    End Function

    <Fact>
    Public Sub ProgramStartsAndStaysUp()
        Dim program As Process = Process.Start(Mono("sblo2wp.exe", ""))
        Try
            ' WaitForExit(5000) returns False while the program is still running, so exiting or
            ' crashing within five seconds fails the test.
            Assert.False(program.WaitForExit(5000))
        Finally
            program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Button1ShowsTheNewestPost()
        Dim text As String = ClickOn(Account & "YOUR_PASSWORD" & vbLf & TwoPosts, "Button1")
        Assert.EndsWith("new & <b>post</b><hr />", text)
        Assert.DoesNotContain("old post", text)
        ' With the stored password set to other, Button1 is expected to show the no-posts message
        ' rather than an error.
        Assert.EndsWith("該当する投稿が見つかりませんでした。", ClickOn(Account & "other" & vbLf & TwoPosts, "Button1"))
        ' With the server gone, the connection is refused and the error is shown.
        StopServer(StartServer(""))
        Assert.StartsWith("エラー：", Click("Button1"))
    End Sub

    <Fact>
    Public Sub Button2ListsRecentPosts()
        Assert.Equal("<ul>11" & vbCrLf & "<li>new & <b>post</b></ul>", ClickOn(Account & "YOUR_PASSWORD" & vbLf & TwoPosts, "Button2"))
        Assert.Equal("該当する投稿が見つかりませんでした。", ClickOn(Account & "YOUR_PASSWORD" & vbLf, "Button2"))
        Assert.Equal("エラー：Wrong password", ClickOn(Account & "other" & vbLf & TwoPosts, "Button2"))
    End Sub

    <Fact>
    Public Sub MTListsRecentTitlesNewestFirst()
        ' A third post dated between the two and listed last, asked for with a count of 2, checks
        ' both the date order and the Take limit.
        Dim server As Process = StartServer(Account & "YOUR_PASSWORD" & vbLf & TwoPosts &
            "12" & vbTab & "20261205T09:00:00" & vbTab & "Middle title" & vbTab & "middle post" & vbLf)
        Try
            Dim mt As sblo2wp.BloggerAPI.IMT = XmlRpcProxyGen.Create(Of sblo2wp.BloggerAPI.IMT)()
            CType(mt, IXmlRpcProxy).Url = "http://blog.sakura.ne.jp/rpc/"
            Dim titles As sblo2wp.BloggerAPI.PostMT() = mt.getRecentPostTitles("YOUR_BLOG_ID", "sampleuser.example", "YOUR_PASSWORD", 2)
            Assert.Equal({"New title", "Middle title"}, titles.Select(Function(post) post.title))
        Finally
            StopServer(server)
        End Try
    End Sub
End Class
