Imports System.Web.UI

''' <summary>
''' A class representing a collection of HyperLinkItem
''' </summary>
''' <remarks>
''' HyperLinkItemCollection is a class that represents a collection of 
''' HyperLinkItems. It is derived from List(Of T) (T = HyperLinkItem). 
'''
''' List(Of T) provides a rich set of methods for manipulating a collection 
''' such as Add, Remove, IndexOf, and so forth. This class extends the collection
''' to also maintain its state by storing it in the view state. 
''' </remarks>
Public Class HyperLinkItemCollection
    Inherits List(Of HyperLinkItem)
    Implements IStateManager

    ' Tracking whether the control is maintaining viewstate
    Private _marked As Boolean = False

    ''' <summary>
    ''' Loads the collection from the view state
    ''' </summary>
    ''' <param name="state">Object containing the persisted state</param>
    ''' <remarks>
    ''' LoadViewState is a custom implementation required by IStateManager
    ''' that loads the state of the collection from the persisted state.
    ''' The persisted state is a triplet maintaining the array of links (url),
    ''' the text of the link, and the associated tooltip information.
    ''' </remarks>
    Public Sub LoadViewState(ByVal state As Object) Implements IStateManager.LoadViewState
        ' With no saved state the current items are kept rather than cleared.
        If state Is Nothing Then
            Return
        End If

        ' Any state that is not a Triplet throws an InvalidCastException.
        Dim triplet As Triplet = DirectCast(state, Triplet)
        ' Loading replaces the contents instead of appending to them.
        Clear()
        ' The slots are First = Url, Second = Text, Third = Tooltip, matching SaveViewState.
        Dim urls() As String = DirectCast(triplet.First, String())
        Dim texts() As String = DirectCast(triplet.Second, String())
        Dim tooltips() As String = DirectCast(triplet.Third, String())

        ' The loop is bounded by the URL array, so the text and tooltip arrays must be at least as
        ' long.
        For i As Integer = 0 To urls.Length - 1
            ' The constructor takes the URL first, then text, then tooltip.
            Add(New HyperLinkItem(urls(i), texts(i), tooltips(i)))
        Next i
    End Sub

    ''' <summary>
    ''' Saves the collection to the view state
    ''' </summary>
    ''' <returns>Object representing the state of the collection</returns>
    ''' <remarks>
    ''' SaveViewState is a custom implementation required by IStateManager
    ''' that persists the state of the collection. The persisted state is
    ''' a triplet maintaining the array of links (url), the text of the 
    ''' link, and the associated tooltip information.
    ''' </remarks>
    Public Function SaveViewState() As Object Implements IStateManager.SaveViewState
        ' Every item is saved whether or not tracking has started.
        Dim cnt As Integer = Count
        ' When Count is 0, the upper bound is -1 and the arrays are empty, so an empty list still
        ' saves a Triplet and reloads as empty.
        Dim tooltips(cnt - 1) As String
        Dim texts(cnt - 1) As String
        Dim urls(cnt - 1) As String

        For i As Integer = 0 To cnt - 1
            tooltips(i) = Me(i).Tooltip
            texts(i) = Me(i).Text
            urls(i) = Me(i).Url
        Next i

        ' The slot order must stay in step with LoadViewState.
        Return New Triplet(urls, texts, tooltips)
    End Function

    ''' <summary>
    ''' Tracking viewstate
    ''' </summary>
    ''' <remarks>
    ''' TrackViewState is a custom implementation required by IStateManager
    ''' that marks the collection as tracking its view state. 
    ''' </remarks>
    Public Sub TrackViewState() Implements IStateManager.TrackViewState
        _marked = True
    End Sub

    ''' <summary>
    ''' Property that determines if the collection is tracking its view state changes
    ''' </summary>
    Public ReadOnly Property IsTrackingViewState() As Boolean Implements IStateManager.IsTrackingViewState
        Get
            Return _marked
        End Get
    End Property

End Class
