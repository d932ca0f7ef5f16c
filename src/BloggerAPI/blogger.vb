' Declares the remote calls from which the CookComputing XmlRpc library builds proxies. IBlogger
' inherits IXmlRpcProxy, so a proxy exposes Url, and each attribute names the method sent. Results
' come back as Post or PostMT arrays.
Imports System.IO.IOException
Imports System.Web
Imports System.Net.WebException
Imports CookComputing.XmlRpc

Namespace BloggerAPI

'Bloggerの拡張インタフェース　metaWeblog-xmlrpc

Public Interface IMetaWeblogger
End Interface

'Blogger API
Public Interface IBlogger
    Inherits IXmlRpcProxy
    <XmlRpcMethod("blogger.getRecentPosts")> _
    Function getRecentPosts(ByVal appkey As String, ByVal blogid As String, ByVal user As String, ByVal password As String, ByVal numberOfPosts As Integer) As Post()
End Interface

'MovableType拡張　mt-xmlrpc
Public Interface IMT
    <XmlRpcMethod("mt.getRecentPostTitles")> _
    Function getRecentPostTitles(ByVal blogid As String, ByVal user As String, ByVal password As String, ByVal numposts As Integer) As PostMT()
End Interface
End Namespace
