''' <summary>
''' Holds one link's URL, display text and tooltip as plain settable strings;
''' HyperLinkItemCollection stores these in three parallel arrays and rebuilds items through the
''' three-argument constructor.
''' </summary>
Public Class HyperLinkItem
    Private _text As String
    Private _url As String
    Private _tooltip As String

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    Public Property Tooltip() As String
        Get
            Return _tooltip
        End Get
        Set(ByVal Value As String)
            _tooltip = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Arguments come in url, text, tooltip order, not the property order, and LoadViewState passes
    ''' them in exactly that order.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal text As String, ByVal tooltip As String)
        _text = text
        _url = url
        _tooltip = tooltip
    End Sub

End Class
