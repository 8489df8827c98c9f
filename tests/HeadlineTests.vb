Imports System.Text.RegularExpressions
Imports Xunit

Public Class HeadlineTests

    Private Shared Function TitleCells(ByVal html As String) As Integer
        Return Regex.Matches(Regex.Match(html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Value, "<td").Count
    End Function

    <Fact>
    Public Sub ClickTogglesTheText()
        Dim page As New Browser()
        Dim html As String = page.Open("Headlines.aspx")
        Assert.Contains("<td>Plain title</td>", page.Part("plain"))
        Assert.Contains("value=""...""", page.Part("plain"))
        Assert.DoesNotContain("Plain text", page.Part("plain"))
        Assert.DoesNotContain("<img", page.Part("plain"))
        ' ShowText starts expanded.
        Assert.Contains("<img src=""icon.gif""", page.Part("open"))
        Assert.Contains("Open text", page.Part("open"))

        page.Click("Plain$")
        Assert.Contains("Plain text", page.Part("plain"))
        Assert.Equal("Plain BeingClosed=False;", page.Part("events"))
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
        Assert.Contains("<table cellpadding=""4"">", styled)
        Assert.Contains("background-color:#CCCCCC;", styled)
        Assert.Contains("<td align=""center"">News</td>", styled)
        Assert.DoesNotContain("cellspacing", styled)

        page.Click("Styled$")
        styled = page.Part("styled")
        Assert.Contains("background-color:#FFCC00;", styled)
        Assert.Contains("<td align=""center"">News</td>", styled)
        Assert.Contains("<input type=""submit"" name=""Styled$ctl", styled)
        Assert.Contains("value=""More""", styled)
    End Sub

    <Fact>
    Public Sub DataBindingShowsTheFirstRecord()
        Dim page As New Browser()
        page.Open("Headlines.aspx")
        Assert.Contains("<td>First title</td>", page.Part("bound"))
        Assert.Contains("First text", page.Part("bound"))
        Assert.Contains("<td>Fixed title</td>", page.Part("fixed"))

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
        Assert.Equal(3, TitleCells(page.Part("open")))
        Assert.Contains("colspan=""3""", page.Part("open"))
        Assert.Contains("colspan=""2""", page.Part("bound"))

        page.Click("Plain$")
        Assert.Equal(2, TitleCells(page.Part("plain")))
        Assert.Contains("colspan=""2""", page.Part("plain"))
        Assert.Contains("colspan=""3""", page.Part("open"))
    End Sub

End Class
