<%@ Page %>
<html><body><form runat="server">
<div id="name"><sc:TextBoxLabel ID="Name" runat="server" Title="Your name" Text="Ann" /></div>
<div id="note"><sc:LabelTextBox ID="Note" runat="server" Title="Note title" Text="Note text" /></div>
</form></body></html>
