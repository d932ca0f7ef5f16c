' Plain data holders for the results of XML-RPC blog calls. Blog carries a blog's address, id and
' name. Post carries one entry's creation time, author id, id and body, and PostMT carries the
' same fields with a title in place of the body. Each class only stores what is set through its
' properties, and ToString returns the name, body or title, so an instance reads as that text
' wherever it is turned into a string.
Imports System.IO.IOException

Imports System.Web
Imports System.Net.WebException
Imports CookComputing.XmlRpc

Namespace BloggerAPI
''' <summary>
''' Blog's property names match the struct member names a blog-list response would use, so the
''' XML-RPC deserializer can fill them by name.
''' </summary>
Public Class Blog
    Private _url As String
    Private _blogid As String
    Private _blogName As String

    ''' <summary>
    ''' Returns Nothing until blogName has been set.
    ''' </summary>
    Public Overrides Function ToString() as String
        Return _blogName
    End Function

    Public Property url() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    Public Property blogid() As String
        Get
            Return _blogid
        End Get
        Set(ByVal Value As String)
            _blogid = Value
        End Set
    End Property

    Public Property blogName() As String
        Get
            Return _blogName
        End Get
        Set(ByVal Value As String)
            _blogName = Value
        End Set
    End Property


End Class

''' <summary>
''' Filled by the proxy for each struct in a blogger.getRecentPosts response; renaming a property
''' stops the member of that name being copied in.
''' </summary>
Public Class Post
    ''' <summary>
    ''' Holds the default DateTime value if the response has no dateCreated member.
    ''' </summary>
    Private _dateCreated As DateTime
    Private _userid As String
    Private _postid As String
    Private _content As String

    ''' <summary>
    ''' Reads through the content property, so it returns the post body or Nothing.
    ''' </summary>
    Public Overrides Function ToString() as String
        Return content
    End Function

    Public Property dateCreated() As DateTime
        Get
            Return _dateCreated
        End Get
        Set(ByVal Value As DateTime)
            _dateCreated = Value
        End Set
    End Property

    Public Property userid() As String
        Get
            Return _userid
        End Get
        Set(ByVal Value As String)
            _userid = Value
        End Set
    End Property

    Public Property postid() As String
        Get
            Return _postid
        End Get
        Set(ByVal Value As String)
            _postid = Value
        End Set
    End Property

    Public Property content() As String
        Get
            Return _content
        End Get
        Set(ByVal Value As String)
            _content = Value
        End Set
    End Property

End Class

''' <summary>
''' Shape of one mt.getRecentPostTitles result, which carries a title instead of content.
''' </summary>
Public Class PostMT
    Private _dateCreated As DateTime
    Private _userid As String
    Private _postid As String
    Private _title As String

    Public Property dateCreated() As DateTime
        Get
            Return _dateCreated
        End Get
        Set(ByVal Value As DateTime)
            _dateCreated = Value
        End Set
    End Property

    Public Property userid() As String
        Get
            Return _userid
        End Get
        Set(ByVal Value As String)
            _userid = Value
        End Set
    End Property

    Public Property postid() As String
        Get
            Return _postid
        End Get
        Set(ByVal Value As String)
            _postid = Value
        End Set
    End Property

    Public Property title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets a PostMT be shown as its title alone.
    ''' </summary>
    Public Overrides Function ToString() as String
        Return _title
    End Function

End Class

End Namespace
