<%@ Page Inherits="SampleControls.VB.Tests.ListPage" %>
<html><body><form runat="server">
<sc:HeadlineListEx ID="List" runat="server" DataTitleField="Name" DataTextField="Summary" OnHeadlineRowCreated="RowCreated" OnHeadlineRowDataBound="RowDataBound">
  <sc:HeadlineItem Title="Declared title" Text="Declared text" />
</sc:HeadlineListEx>
<div id="events"><asp:Literal ID="Fired" runat="server" EnableViewState="false" /></div>
</form></body></html>
