Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Code behind Default.aspx: binds a few records on the first request and writes the events that
''' fire into the Fired label.
''' </summary>
Public Class DefaultPage
    Inherits Page

    Protected Bound As Headline
    Protected List As HeadlineListEx
    Protected Fired As Label

    ''' <summary>
    ''' Binding happens only on the first request. On a postback no data source is set, so whatever
    ''' the two controls show again comes from their own state and not from these records.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not IsPostBack Then
            Dim records As New List(Of HeadlineItem)
            records.Add(New HeadlineItem("Bound from data", "The first record's text."))
            records.Add(New HeadlineItem("Second record", "The second record's text."))
            records.Add(New HeadlineItem("Third record", "The third record's text."))
            ' The same three-record list feeds both controls, so the Headline and the list receive
            ' identical records.
            Bound.DataSource = records
            Bound.DataBind()
            List.DataSource = records
            List.DataBind()
        End If
    End Sub

    Protected Sub HeadlineExpanded(ByVal sender As Object, ByVal e As HeadlineExpandedEventArgs)
        ' Each event appends to Fired.Text, so several events fired in one request all show.
        ' DirectCast throws if sender is not a Control.
        Fired.Text &= "HeadlineExpanded on " & DirectCast(sender, Control).ID & ", BeingClosed=" & e.BeingClosed & ". "
    End Sub

    Protected Sub HeadlineRowDataBound(ByVal sender As Object, ByVal e As HeadlineRowEventArgs)
        ' e.DataItem is used directly as a record with a Title, so the handler takes the row's
        ' record from the event arguments and not from the sender.
        Fired.Text &= "HeadlineRowDataBound for row " & e.RowIndex & " (" & e.DataItem.Title & "). "
    End Sub
End Class
