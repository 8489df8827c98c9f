<%@ Page Inherits="SampleControls.VB.Example.DefaultPage" %>
<!DOCTYPE html>
<html>
<head><title>SampleControls.VB</title></head>
<body>
<form runat="server">
  <h2>Headline</h2>
  <sc:Headline ID="News" runat="server" Title="Controls in Visual Basic" Text="Click the button again to hide this text."
      IconUrl="icon.gif" ExpandButtonText="Read more" OnHeadlineExpanded="HeadlineExpanded">
    <TitleStyle BackColor="#FFCC66" BackColorClosed="#DDDDDD" HorizontalAlign="Center" CellPadding="4" />
    <TextStyle BackColor="#FFFFEE" Font-Italic="true" />
  </sc:Headline>

  <h2>Headline bound to data</h2>
  <sc:Headline ID="Bound" runat="server" DataTitleField="Title" DataTextField="Text" OnHeadlineExpanded="HeadlineExpanded" />

  <h2>HeadlineListEx</h2>
  <sc:HeadlineListEx ID="List" runat="server" DataTitleField="Title" DataTextField="Text" OnHeadlineRowDataBound="HeadlineRowDataBound">
    <sc:HeadlineItem Title="Declared in the markup" Text="This item comes first, before the bound records." />
  </sc:HeadlineListEx>

  <h2>LabelTextBox and TextBoxLabel</h2>
  <sc:LabelTextBox ID="Note" runat="server" Title="Note" Text="A label, then a text box" />
  <br />
  <sc:TextBoxLabel ID="Name" runat="server" Title="Your name" Text="Ann" />
  <asp:Button ID="Send" runat="server" Text="Send" />

  <p><asp:Label ID="Fired" runat="server" EnableViewState="false" /></p>
</form>
</body>
</html>
