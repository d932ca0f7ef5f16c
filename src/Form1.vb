' Two button handlers fetch the latest post from one XML-RPC endpoint and write it into Label1 as
' HTML text. Button1 builds the blogger.getRecentPosts request by hand, posts it with
' HttpWebRequest and picks the content members out of the returned XML. Button2 makes the same
' call through the IBlogger proxy and reads typed Post objects. Both show an HTML-encoded error or
' a not-found notice and stop early.
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Net.WebException
Imports System.Text
Imports System.Xml
Imports CookComputing.XmlRpc

Public Class Form1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim rpc_url As String = "http://blog.sakura.ne.jp/rpc/"
        Dim call_method As String = "blogger.getRecentPosts"
        Dim call_blogid As String = "YOUR_BLOG_ID"
        Dim call_user As String = "sampleuser.example"
        Dim call_password As String = "YOUR_PASSWORD"
        Dim call_posts As Integer = 1

        Dim rpc_xml As String = "<?xml version=""1.0""?>" + _
            "<methodCall>" + _
            "<methodName>{0}</methodName>" + _
            "<params>" + _
            "<param><value><string>{1}</string></value></param>" + _
            "<param><value><string>{2}</string></value></param>" + _
            "<param><value><string>{3}</string></value></param>" + _
            "<param><value><string>{4}</string></value></param>" + _
            "<param><value><i4>{5}</i4></value></param>" + _
            "</params>" + _
            "</methodCall>"
        ' Placeholders fill in order: {0} method name, {1} appkey, {2} blog id, {3} user, {4}
        ' password, {5} post count as an i4.
        rpc_xml = String.Format(rpc_xml, call_method, "", call_blogid, call_user, call_password, call_posts)

        Dim xmlReq() As Byte = Encoding.UTF8.GetBytes(rpc_xml)
        
        Dim request As HttpWebRequest = HttpWebRequest.Create(rpc_url)
        request.Method = "POST"
        request.ContentType = "text/xml"
        ' Uses the UTF-8 byte count rather than the character count, so the length stays correct
        ' for non-ASCII text; it must be set before GetRequestStream.
        request.ContentLength = xmlReq.Length
        ' 受信する
        Dim response As HttpWebResponse = Nothing
        Dim doc As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities named in the response.
        doc.XmlResolver = Nothing
        Try
            Dim rpcReq As Stream = request.GetRequestStream()
            rpcReq.Write(xmlReq, 0, xmlReq.Length)
            ' Closing the stream completes the request body before GetResponse waits for the
            ' reply.
            rpcReq.Close()
            response = request.GetResponse()
            Dim resSt As Stream = response.GetResponseStream()
            doc.Load(resSt)
        Catch ex As Exception
            Label1.Text = "エラー：" & HttpUtility.HtmlEncode(ex.Message)
            Exit Sub
        Finally
            ' Finally also runs after the Exit Sub in Catch, so the response is closed on both
            ' paths.
            If response IsNot Nothing Then
                response.Close()
            End If
        End Try

        '結果をXML解釈する
        Dim xmlNode As XmlNode
        Dim xmlNodes As XmlNodeList
        xmlNode = doc.SelectSingleNode("/methodResponse/params")
        ' An XML-RPC fault reply has a fault element instead of params, so a fault also ends here.
        If xmlNode Is Nothing Then
            '見つからないときの処理
            Label1.Text = "該当する投稿が見つかりませんでした。"
            Exit Sub
        End If
        '見つかった場合
        Label1.Text = ""
        ' Every member whose name is content adds its value text followed by <hr />; with one
        ' requested post this gives one body.
        xmlNodes = xmlNode.SelectNodes("//member")
        For Each parentNode As XmlNode In xmlNodes
            If parentNode.SelectSingleNode("name").InnerText = "content" Then
                Label1.Text += parentNode.SelectSingleNode("value").InnerText + "<hr />"
            End If
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The proxy serializes arguments from the IBlogger declaration and fills Post properties
        ' from response struct members of the same names.
        Dim Blogger As BloggerAPI.IBlogger = XmlRpcProxyGen.Create(Of BloggerAPI.IBlogger)()
        Blogger.Url = "http://blog.sakura.ne.jp/rpc/"
        Dim posts As BloggerAPI.Post()
        Try
            posts = Blogger.getRecentPosts("", "YOUR_BLOG_ID", "sampleuser.example", "YOUR_PASSWORD", 1)
        Catch ex As Exception
            Label1.Text = "エラー：" & HttpUtility.HtmlEncode(ex.Message)
            Exit Sub
        End Try
        ' A Nothing result and an empty array are both treated as no posts.
        If posts Is Nothing OrElse posts.Length = 0 Then
            Label1.Text = "該当する投稿が見つかりませんでした。"
            Exit Sub
        End If
        Label1.Text = ""
        Label1.Text += "<ul>"
        ' Each post adds its id, then an <li> with its content, all inside one <ul>.
        For Each blogPost As BloggerAPI.Post In posts
            Label1.Text += blogPost.postid & vbCrLf
            Label1.Text += "<li>" & blogPost.content
        Next
        Label1.Text += "</ul>"
    End Sub
End Class
