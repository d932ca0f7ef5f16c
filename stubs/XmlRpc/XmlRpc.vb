' Stand-in for the XML-RPC client library CookComputing.XmlRpc, which the package registry here
' does not serve. It holds only the members that sblo2wp calls.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Security
Imports System.Text
Imports System.Xml

''' <summary>Names the XML-RPC method that a call of the interface method sends.</summary>
<AttributeUsage(AttributeTargets.Method)> _
Public Class XmlRpcMethodAttribute
    Inherits Attribute

    Public ReadOnly Method As String

    Public Sub New(ByVal method As String)
        Me.Method = method
    End Sub
End Class

''' <summary>Every proxy that XmlRpcProxyGen creates implements this; Url is the server's endpoint.</summary>
Public Interface IXmlRpcProxy
    ''' <summary>
    ''' CookComputing's IXmlRpcProxy also declares members such as Timeout, Proxy and Credentials;
    ''' this stub has only Url, which Invoke keeps in the proxy's own field.
    ''' </summary>
    Property Url() As String
End Interface

Public Class XmlRpcProxyGen
    ''' <summary>Returns an object that implements the interface T and IXmlRpcProxy.</summary>
    Public Shared Function Create(Of T)() As T
        Return CType(New XmlRpcRealProxy(GetType(T)).GetTransparentProxy(), T)
    End Function
End Class

Friend Class XmlRpcRealProxy
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private ReadOnly _type As Type
    Private _url As String

    Public Sub New(ByVal type As Type)
        MyBase.New(type)
        _type = type
    End Sub

    Public Property TypeName() As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType.IsAssignableFrom(_type) OrElse fromType Is GetType(IXmlRpcProxy)
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim callMsg As IMethodCallMessage = msg
        Dim result As Object = Nothing
        Try
            Select Case callMsg.MethodName
                Case "get_Url"
                    result = _url
                Case "set_Url"
                    _url = callMsg.Args(0)
                Case Else
                    result = CallServer(callMsg.MethodBase, callMsg.Args)
            End Select
        Catch ex As Exception
            Return New ReturnMessage(ex, callMsg)
        End Try
        Return New ReturnMessage(result, Nothing, 0, callMsg.LogicalCallContext, callMsg)
    End Function

    ''' <summary>POSTs the methodCall to Url and turns the methodResponse into the method's return type.</summary>
    Private Function CallServer(ByVal method As MethodInfo, ByVal args As Object()) As Object
        Dim attr As XmlRpcMethodAttribute = Attribute.GetCustomAttribute(method, GetType(XmlRpcMethodAttribute))
        Dim xml As New StringBuilder("<?xml version=""1.0""?><methodCall><methodName>")
        xml.Append(SecurityElement.Escape(attr.Method)).Append("</methodName><params>")
        For Each arg As Object In args
            ' Only Integer arguments go out as i4 and every other argument is escaped as a string,
            ' whereas CookComputing serializes booleans, doubles, dates, arrays and structs by
            ' their own types.
            If TypeOf arg Is Integer Then
                xml.Append("<param><value><i4>" & arg & "</i4></value></param>")
            Else
                xml.Append("<param><value><string>" & SecurityElement.Escape(arg) & "</string></value></param>")
            End If
        Next
        Dim body() As Byte = Encoding.UTF8.GetBytes(xml.Append("</params></methodCall>").ToString())

        Dim request As HttpWebRequest = WebRequest.Create(_url)
        request.Method = "POST"
        request.ContentType = "text/xml"
        request.ContentLength = body.Length
        Using stream As Stream = request.GetRequestStream()
            stream.Write(body, 0, body.Length)
        End Using
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        Using response As WebResponse = request.GetResponse()
            doc.Load(response.GetResponseStream())
        End Using

        Dim fault As XmlNode = doc.SelectSingleNode("/methodResponse/fault/value/struct/member[name='faultString']/value")
        ' A fault becomes a plain Exception holding only faultString, where CookComputing throws
        ' XmlRpcFaultException with FaultCode and FaultString.
        If fault IsNot Nothing Then Throw New Exception(fault.InnerText)
        Return ReadValue(doc.SelectSingleNode("/methodResponse/params/param/value"), method.ReturnType)
    End Function

    Private Shared Function ReadValue(ByVal value As XmlNode, ByVal type As Type) As Object
        Dim typed As XmlNode = value.SelectSingleNode("*")
        If typed Is Nothing Then Return value.InnerText
        Select Case typed.Name
            Case "array"
                Dim items As XmlNodeList = typed.SelectNodes("data/value")
                Dim result As Array = Array.CreateInstance(type.GetElementType(), items.Count)
                For i As Integer = 0 To items.Count - 1
                    result.SetValue(ReadValue(items(i), type.GetElementType()), i)
                Next
                Return result
            Case "struct"
                Dim result As Object = Activator.CreateInstance(type)
                For Each member As XmlNode In typed.SelectNodes("member")
                    Dim prop As PropertyInfo = type.GetProperty(member.SelectSingleNode("name").InnerText)
                    If prop IsNot Nothing Then prop.SetValue(result, ReadValue(member.SelectSingleNode("value"), prop.PropertyType))
                Next
                Return result
            Case "i4", "int"
                Return Integer.Parse(typed.InnerText, CultureInfo.InvariantCulture)
            Case "boolean"
                Return typed.InnerText.Trim() = "1"
            Case "dateTime.iso8601"
                Return DateTime.ParseExact(typed.InnerText.Trim(), "yyyyMMdd'T'HH:mm:ss", CultureInfo.InvariantCulture)
            Case Else
                Return typed.InnerText
        End Select
    End Function
End Class
