' Holds one headline's title and text and carries them through view state as a two-part Pair,
' title first. Headline keeps one as its bound content, and HeadlineListEx creates one per
' declared or bound record.
Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI

Public Class HeadlineItem
    Implements IStateManager

    Private _text As String
    Private _title As String

    Private _marked As Boolean 'whether this item is being tracked

    ''' <summary>
    ''' A null state leaves both fields untouched; otherwise both are replaced, even with null
    ''' values.
    ''' </summary>
    Public Sub LoadViewState(ByVal state As Object) Implements IStateManager.LoadViewState
        If state IsNot Nothing Then
            Dim pair As Pair = DirectCast(state, Pair)

            _title = CStr(pair.First)
            _text = CStr(pair.Second)
        End If

    End Sub

    ''' <summary>
    ''' Returns a Pair even when both fields are null, so this never yields Nothing.
    ''' </summary>
    Public Function SaveViewState() As Object Implements IStateManager.SaveViewState
        Return New Pair(_title, _text)
    End Function

    ''' <summary>
    ''' Only raises the flag; saving does not check it.
    ''' </summary>
    Public Sub TrackViewState() Implements IStateManager.TrackViewState
        _marked = True
    End Sub

    Public ReadOnly Property IsTrackingViewState() As Boolean Implements IStateManager.IsTrackingViewState
        Get
            Return _marked
        End Get
    End Property

    'default constructor
    Public Sub New()
    End Sub

    'overloaded Constructor
    Public Sub New(ByVal title As String, ByVal text As String)
        _text = text
        _title = title
    End Sub

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
End Class
