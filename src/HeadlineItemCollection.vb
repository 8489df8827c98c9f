Imports System
Imports System.Collections.Generic
Imports System.Web.UI

''' <summary>
''' State is a Pair of two parallel string arrays, titles and texts, with one entry per item in list
''' order.
''' </summary>
Public Class HeadlineItemCollection
    Inherits List(Of HeadlineItem)
    Implements IStateManager
    'default constructor

    Private _marked As Boolean = False

    Public Sub New()
    End Sub

    Public ReadOnly Property IsTrackingViewState() As Boolean Implements IStateManager.IsTrackingViewState
        Get
            Return _marked
        End Get
    End Property

    Public Sub LoadViewState(ByVal state As Object) Implements IStateManager.LoadViewState
        If state IsNot Nothing Then
            Dim pair As Pair = DirectCast(state, Pair)

            Dim arrayOfTitle() As String
            Dim arrayOfText() As String

            ' Clearing first stops the loaded items being appended after items that already exist.
            Clear() 'clear out the collection before loading from viewstate

            'get the state value
            arrayOfTitle = DirectCast(pair.First, String())
            ' The text array's length drives the loop. SaveViewState always writes both arrays
            ' with the same length.
            arrayOfText = DirectCast(pair.Second, String())

            Dim iCount As Integer

            'loop over length of arrays and add to the collection
            For iCount = 0 To arrayOfText.Length - _
                1
                'add to the state collection
                Add(New HeadlineItem(arrayOfTitle(iCount), arrayOfText(iCount)))
            Next iCount

        End If
    End Sub

    Public Function SaveViewState() As Object Implements IStateManager.SaveViewState
        Dim arrayOfTitle() As String
        Dim arrayOfText() As String

        'init the two arrays based on the size of the collection
        Dim iCnt As Integer = Count - 1

        ' With no items iCnt is -1 and both arrays are empty. With 3 items the indexes run from 0
        ' to 2.
        arrayOfTitle = New String(iCnt) {}
        arrayOfText = New String(iCnt) {}

        'loop through the collection and save the state
        'of each element.

        For idx As Integer = 0 To iCnt
            arrayOfTitle(idx) = Me(idx).Title
            arrayOfText(idx) = Me(idx).Text
        Next idx

        'return the two arrays as a Pair.
        Return New Pair(arrayOfTitle, arrayOfText)
    End Function

    public Sub TrackViewState() implements IStateManager.TrackViewState
        _marked = True
    End Sub

End Class
