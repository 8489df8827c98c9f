Imports Xunit

Public Class FieldTests

    <Fact>
    Public Sub TextBoxLabelKeepsWhatIsPosted()
        Dim page As New Browser()
        page.Open("Fields.aspx")
        Assert.Equal("<span>Name &amp; city</span><input name='Name' type='text' value='Ann'>", page.Part("name"))

        ' Inside a user control the input is named by the UniqueID that the page posts back to.
        page.Post("Name", "Bob & Co", "Inner$City", "Bergen")
        Assert.Contains("value='Bob &amp; Co'", page.Part("name"))
        Assert.Contains("name='Inner$City' type='text' value='Bergen'", page.Part("inner"))
        ' The same value again leaves Text as it was.
        page.Post()
        Assert.Contains("value='Bob &amp; Co'", page.Part("name"))
        page.Post("Name", "")
        Assert.Contains("value=''", page.Part("name"))
    End Sub

    <Fact>
    Public Sub LabelTextBoxRendersTitleAndText()
        Dim page As New Browser()
        page.Open("Fields.aspx")
        Dim html As String = page.Part("note")
        Assert.Matches("^<span id=""Note""><span>Note title</span><input type=""text"" value=""Note text"" name=""Note\$ctl\d+"" /></span>$", html)
    End Sub

End Class
