Imports System.Text.RegularExpressions
Imports Xunit

Public Class HeadlineTests

    ' The text cell spans as many columns as the title row has cells.
    Private Shared Sub AssertTextSpansTitleRow(ByVal html As String, ByVal cells As Integer)
        Assert.Equal(cells, Regex.Matches(Regex.Match(html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Value, "<td").Count)
        Assert.Contains("colspan=""" & cells & """", html)
    End Sub

    <Fact>
    Public Sub ClickTogglesTheText()
        Dim page As New Browser()
        page.Open("Headlines.aspx")
        ' The plain headline starts collapsed: its title cell and a "..." button are rendered, but
        ' no text and no icon.
        Assert.Contains("<td>Plain title</td>", page.Part("plain"))
        Assert.Contains("value=""...""", page.Part("plain"))
        Assert.DoesNotContain("Plain text", page.Part("plain"))
        Assert.DoesNotContain("<img", page.Part("plain"))
        ' ShowText starts expanded.
        Assert.Contains("<img src=""icon.gif""", page.Part("open"))
        Assert.Contains("Open text", page.Part("open"))

        ' Posts the first submit button whose name starts with "Plain$", which expands it and
        ' raises one event with BeingClosed False.
        page.Click("Plain$")
        Assert.Contains("Plain text", page.Part("plain"))
        Assert.Equal("Plain BeingClosed=False;", page.Part("events"))
        ' A post with no button leaves the text open and the events part empty, so the event fires
        ' only when the button is clicked.
        page.Post()
        Assert.Contains("Plain text", page.Part("plain"))
        Assert.Equal("", page.Part("events"))
        page.Click("Plain$")
        Assert.DoesNotContain("Plain text", page.Part("plain"))
        Assert.Equal("Plain BeingClosed=True;", page.Part("events"))
        Assert.Contains("Open text", page.Part("open"))
    End Sub

    <Fact>
    Public Sub TitleStyleColoursTheTitleRow()
        Dim page As New Browser()
        page.Open("Headlines.aspx")
        Dim styled As String = page.Part("styled")
        ' CellSpacing is left unset, so its -1 default puts no cellspacing attribute on the table.
        Assert.Contains("<table cellpadding=""4"">", styled)
        Assert.Contains("background-color:#CCCCCC;", styled)
        Assert.Contains("<td align=""center"">News</td>", styled)
        Assert.DoesNotContain("cellspacing", styled)
        Assert.Contains("value=""More""", styled)

        page.Click("Styled$")
        ' After the click the title row carries a different background colour, so the colour
        ' follows the open or closed state.
        Assert.Contains("background-color:#FFCC00;", page.Part("styled"))
    End Sub

    <Fact>
    Public Sub DataBindingShowsTheFirstRecord()
        Dim page As New Browser()
        page.Open("Headlines.aspx")
        Assert.Contains("<td>First title</td>", page.Part("bound"))
        Assert.Contains("First text", page.Part("bound"))
        Assert.Contains("<td>Fixed title</td>", page.Part("fixed"))
        ' The Headline's own Load event fires.
        Assert.Contains("<td>Set on Load</td>", page.Part("loading"))

        ' On this postback OnLoad does not bind, yet Bound still shows its first record.
        page.Click("Fixed$")
        Assert.Contains("<td>First title</td>", page.Part("bound"))
        Assert.Contains("First text", page.Part("bound"))
        Assert.Contains("<td>Fixed title</td>", page.Part("fixed"))
        Assert.Contains("First text", page.Part("fixed"))
    End Sub

    <Fact>
    Public Sub TextCellSpansTheTitleRow()
        Dim page As New Browser()
        page.Open("Headlines.aspx")
        ' The open headline's title row has three cells and the bound one two, and each text cell
        ' must span exactly that many columns.
        AssertTextSpansTitleRow(page.Part("open"), 3)
        AssertTextSpansTitleRow(page.Part("bound"), 2)

        page.Click("Plain$")
        AssertTextSpansTitleRow(page.Part("plain"), 2)
        AssertTextSpansTitleRow(page.Part("open"), 3)
    End Sub

End Class
