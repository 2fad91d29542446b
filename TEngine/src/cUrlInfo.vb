''' <summary>
''' Holds the data for one URL entry: a numeric id, its name or alias, the URL used when it is
''' accessed, an error URL, the URL to go to after a successful post, and a browser name. Every
''' property is a plain Get/Set pair over one private field. Setters store values as given, with no
''' checks, and string fields left unset read back as Nothing.
''' </summary>
Public Class cUrlInfo

    Private varUrlID As Short
    Private varUrlString As String ' url alias or name
    Private varUrlAccess As String 'url when accessed

    Private varUrlError As String  'error url
    Private varUrlNavigate As String 'url after success post operation

    Private varBrowser As String

    Public Property UrlID() As Short
        Get
            Return varUrlID
        End Get
        Set(ByVal Value As Short)
            varUrlID = Value
        End Set
    End Property

    Public Property UrlString() As String
        Get
            Return varUrlString
        End Get
        Set(ByVal Value As String)
            varUrlString = Value
        End Set
    End Property

    Public Property BorwserName() As String
        Get
            Return varBrowser
        End Get
        Set(ByVal Value As String)
            varBrowser = Value
        End Set
    End Property

    Public Property UrlAccess() As String
        Get
            Return varUrlAccess
        End Get
        Set(ByVal Value As String)
            varUrlAccess = Value
        End Set
    End Property


    Public Property UrlError() As String
        Get
            Return varUrlError
        End Get
        Set(ByVal Value As String)
            varUrlError = Value
        End Set
    End Property

    Public Property UrlNavigate() As String
        Get
            Return varUrlNavigate
        End Get
        Set(ByVal Value As String)
            varUrlNavigate = Value
        End Set
    End Property

End Class
