Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Code behind Site/Headlines.aspx: binds two records on the first request and writes each
''' HeadlineExpanded event into the Fired literal.
''' </summary>
Public Class HeadlinesPage
    Inherits Page

    Protected Bound As Headline
    Protected Fixed As Headline
    Protected Fired As Literal

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not IsPostBack Then
            Bound.DataSource = Records()
            Bound.DataBind()
            Fixed.DataSource = Records()
            Fixed.DataBind()
        End If
    End Sub

    Protected Sub Expanded(ByVal sender As Object, ByVal e As HeadlineExpandedEventArgs)
        Fired.Text &= DirectCast(sender, Control).ID & " BeingClosed=" & e.BeingClosed & ";"
    End Sub

    Protected Sub Loaded(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, Headline).Title = "Set on Load"
    End Sub

    Public Shared Function Records() As Object()
        Return New Object() {New With {.Name = "First title", .Summary = "First text"}, New With {.Name = "Second title", .Summary = "Second text"}}
    End Function
End Class

''' <summary>
''' Code behind Site/List.aspx: binds the records on the first request, and again on a postback
''' that sends Rebind, and writes the row events into the Fired literal.
''' </summary>
Public Class ListPage
    Inherits Page

    Protected List As HeadlineListEx
    Protected Fired As Literal

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not IsPostBack OrElse Request.Form("Rebind") IsNot Nothing Then
            List.DataSource = HeadlinesPage.Records()
            List.DataBind()
        End If
    End Sub

    Protected Sub RowCreated(ByVal sender As Object, ByVal e As HeadlineRowEventArgs)
        Fired.Text &= "created " & e.RowIndex & ";"
    End Sub

    Protected Sub RowDataBound(ByVal sender As Object, ByVal e As HeadlineRowEventArgs)
        Fired.Text &= "bound " & e.RowIndex & " " & e.DataItem.Title & " " & (e.Item.DataItem Is e.DataItem) & ";"
    End Sub
End Class
