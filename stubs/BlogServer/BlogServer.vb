' Stand-in for the blog's XML-RPC server (http://blog.sakura.ne.jp/rpc/), which cannot be reached
' here. It serves one blog read from a text file: line 1 the blog id, line 2 the user name, line 3
' the password, then one post a line: postid, dateCreated (yyyyMMddTHH:mm:ss), title and content,
' separated by tabs.
' Usage: mono BlogServer.exe PORT FILE; it answers on http://*:PORT/rpc/, also as an HTTP proxy.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Xml

Module BlogServer
    Sub Main(ByVal args As String())
        Dim blog() As String = File.ReadAllLines(args(1), Encoding.UTF8)
        Dim posts = blog.Skip(3).Select(Function(line) line.Split(vbTab)).OrderByDescending(Function(post) post(1)).ToArray()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/rpc/")
        listener.Start()
        Console.WriteLine("listening")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(context.Request.InputStream)
            Dim method As String = doc.SelectSingleNode("/methodCall/methodName").InnerText
            Dim params = doc.SelectNodes("/methodCall/params/param/value").Cast(Of XmlNode).Select(Function(v) v.InnerText).ToList()
            ' blogger.getRecentPosts leads with an appkey.
            If method = "blogger.getRecentPosts" Then params.RemoveAt(0)
            Dim answer As String
            If method <> "blogger.getRecentPosts" AndAlso method <> "mt.getRecentPostTitles" Then
                answer = Fault("Unknown method: " & method)
            ElseIf params(0) <> blog(0) Then
                answer = Fault("Unknown blog id: " & params(0))
            ElseIf params(1) <> blog(1) Then
                answer = Fault("Unknown user: " & params(1))
            ElseIf params(2) <> blog(2) Then
                answer = Fault("Wrong password")
            Else
                Dim textName As String = If(method.StartsWith("mt."), "title", "content")
                Dim values = posts.Take(CInt(params(3))).Select(Function(post) "<value><struct>" &
                    Member("dateCreated", "<dateTime.iso8601>" & post(1) & "</dateTime.iso8601>") &
                    Member("userid", "<string>" & SecurityElement.Escape(blog(1)) & "</string>") &
                    Member("postid", "<string>" & SecurityElement.Escape(post(0)) & "</string>") &
                    Member(textName, "<string>" & SecurityElement.Escape(post(If(textName = "title", 2, 3))) & "</string>") &
                    "</struct></value>")
                answer = "<params><param><value><array><data>" & String.Concat(values) & "</data></array></value></param></params>"
            End If
            Dim body() As Byte = Encoding.UTF8.GetBytes("<?xml version=""1.0""?><methodResponse>" & answer & "</methodResponse>")
            context.Response.ContentType = "text/xml"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Member(ByVal name As String, ByVal value As String) As String
        Return "<member><name>" & name & "</name><value>" & value & "</value></member>"
    End Function

    Private Function Fault(ByVal message As String) As String
        Return "<fault><value><struct>" & Member("faultCode", "<int>4</int>") &
            Member("faultString", "<string>" & SecurityElement.Escape(message) & "</string>") & "</struct></value></fault>"
    End Function
End Module
