' Defines the table row that HeadlineListEx creates for each headline, a list type for those rows,
' and the event data passed with the row events.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' As a naming container, each row gives the controls inside it a separate id scope.
''' </summary>
Public Class HeadlineRow
    Inherits TableRow
    Implements INamingContainer

    Private _dataItem As Object
    Private _rowType As HeadlineRowType

    Public Sub New(ByVal rowType As HeadlineRowType)
        _rowType = rowType
    End Sub

    Public Property DataItem() As Object
        Get
            Return _dataItem
        End Get
        Set(ByVal value As Object)
            _dataItem = value
        End Set
    End Property

    Public ReadOnly Property RowType() As HeadlineRowType
        Get
            Return _rowType
        End Get
    End Property

End Class

Public Class HeadlineRowCollection
    Inherits List(Of HeadlineRow)

End Class
''' <summary>
''' DataItem is set only for HeadlineRowDataBound; HeadlineRowCreated leaves it Nothing.
''' </summary>
Public Class HeadlineRowEventArgs
    Inherits EventArgs
    Public DataItem As HeadlineItem

    Public RowType As HeadlineRowType
    Public RowIndex As Integer
    Public Item As HeadlineRow
End Class
