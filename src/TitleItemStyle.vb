Imports System.ComponentModel
Imports System.Drawing
Imports System.Web.UI.WebControls

''' <summary>
''' The style of a Headline's title row. Beside the TableItemStyle values it holds the table's
''' padding and spacing, and the colours the title row takes while the text is collapsed. The
''' values are kept in the style's own ViewState.
''' </summary>
Public Class TitleItemStyle
    Inherits TableItemStyle

    ' -1 is the Table's own default, so nothing is rendered while unset.
    Public Property CellPadding() As Integer
        Get
            Dim padding As Object = ViewState("CellPadding")
            If padding Is Nothing Then
                Return -1
            End If
            Return CInt(padding)
        End Get
        Set(ByVal value As Integer)
            ViewState("CellPadding") = value
        End Set
    End Property

    Public Property CellSpacing() As Integer
        Get
            Dim spacing As Object = ViewState("CellSpacing")
            If spacing Is Nothing Then
                Return -1
            End If
            Return CInt(spacing)
        End Get
        Set(ByVal value As Integer)
            ViewState("CellSpacing") = value
        End Set
    End Property

    '* the title row's back colour while the text is collapsed
    <TypeConverter(GetType(WebColorConverter))> _
    Public Property BackColorClosed() As Color
        Get
            Dim closedColor As Object = ViewState("BackColorClosed")
            If closedColor Is Nothing Then
                Return Color.Empty
            End If
            Return CType(closedColor, Color)
        End Get
        Set(ByVal value As Color)
            ViewState("BackColorClosed") = value
        End Set
    End Property

    '* the title row's fore colour while the text is collapsed
    <TypeConverter(GetType(WebColorConverter))> _
    Public Property ForeColorClosed() As Color
        Get
            Dim closedColor As Object = ViewState("ForeColorClosed")
            If closedColor Is Nothing Then
                Return Color.Empty
            End If
            Return CType(closedColor, Color)
        End Get
        Set(ByVal value As Color)
            ViewState("ForeColorClosed") = value
        End Set
    End Property

End Class
