Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports Xunit

Public Class ListTests

    Private Shared Function Titles(ByVal html As String) As String()
        ' Captures the text of every td that is directly followed by a right-aligned td, which
        ' picks one title per row in document order.
        Return Regex.Matches(html, "<td>([^<]*)</td><td align=""right"">").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub ListShowsDeclaredAndBoundRows()
        Dim page As New Browser()
        Dim rows() As String = {"Declared title", "First title", "Second title"}
        Assert.Equal(rows, Titles(page.Open("List.aspx")))
        ' Each row raises created and then bound, at indexes 0, 1 and 2: the declared row first,
        ' then the two records. The trailing True shows that e.Item.DataItem is the same object as
        ' e.DataItem.
        Assert.Equal("created 0;bound 0 Declared title True;created 1;bound 1 First title True;created 2;bound 2 Second title True;", page.Part("events"))

        Assert.Equal(rows, Titles(page.Post()))
        ' Without Rebind the postback only recreates the three rows, so no bound events appear.
        Assert.Equal("created 0;created 1;created 2;", page.Part("events"))
        ' Binding again replaces the bound rows and keeps the declared one.
        Assert.Equal(rows, Titles(page.Post("Rebind", "1")))

        ' Index 1 skips the first submit under "List$" and posts the second, which belongs to the
        ' first bound row.
        page.Click("List$", 1)
        Assert.Equal(rows, Titles(page.Html))
        Assert.Contains("First text", page.Html)
        Assert.DoesNotContain("Declared text", page.Html)
        Assert.DoesNotContain("Second text", page.Html)
    End Sub

    <Fact>
    Public Sub CollectionsComeBackThroughTheStateFormatter()
        Dim formatter As New ObjectStateFormatter()
        Dim links As New HyperLinkItemCollection()
        links.Add(New HyperLinkItem("a.aspx", "A", "First link"))
        links.Add(New HyperLinkItem("b.aspx", "B", Nothing))
        links.Add(New HyperLinkItem("c.aspx", "C", "Third link"))
        Dim loadedLinks As New HyperLinkItemCollection()
        ' The state goes through Serialize and then Deserialize into a fresh collection, including
        ' a Nothing tooltip, and the Url|Text|Tooltip strings must match in order.
        loadedLinks.LoadViewState(formatter.Deserialize(formatter.Serialize(links.SaveViewState())))
        Assert.Equal(links.Select(Function(l) l.Url & "|" & l.Text & "|" & l.Tooltip), loadedLinks.Select(Function(l) l.Url & "|" & l.Text & "|" & l.Tooltip))

        Dim items As New HeadlineItemCollection()
        items.Add(New HeadlineItem("One", "First"))
        items.Add(New HeadlineItem("Two", "Second"))
        Dim loadedItems As New HeadlineItemCollection()
        ' The stale entry checks that LoadViewState replaces existing items instead of appending
        ' to them.
        loadedItems.Add(New HeadlineItem("Stale", "Gone"))
        loadedItems.LoadViewState(formatter.Deserialize(formatter.Serialize(items.SaveViewState())))
        Assert.Equal(items.Select(Function(i) i.Title & "|" & i.Text), loadedItems.Select(Function(i) i.Title & "|" & i.Text))
    End Sub

End Class
