<%@ Page Inherits="SampleControls.VB.Tests.HeadlinesPage" %>
<html><body><form runat="server">
<div id="plain"><sc:Headline ID="Plain" runat="server" Title="Plain title" Text="Plain text" OnHeadlineExpanded="Expanded" /></div>
<div id="open"><sc:Headline ID="Open" runat="server" Title="Open title" Text="Open text" IconUrl="icon.gif" ShowText="True" /></div>
<div id="styled"><sc:Headline ID="Styled" runat="server" Title="News" Text="Body" IconUrl="icon.gif" ExpandButtonText="More">
  <TitleStyle BackColor="#FFCC00" BackColorClosed="#CCCCCC" HorizontalAlign="Center" CellPadding="4" />
</sc:Headline></div>
<div id="bound"><sc:Headline ID="Bound" runat="server" DataTitleField="Name" DataTextField="Summary" ShowText="True" /></div>
<div id="fixed"><sc:Headline ID="Fixed" runat="server" Title="Fixed title" DataTitleField="Name" DataTextField="Summary" /></div>
<div id="loading"><sc:Headline ID="Loading" runat="server" OnLoad="Loaded" /></div>
<div id="events"><asp:Literal ID="Fired" runat="server" EnableViewState="false" /></div>
</form></body></html>
