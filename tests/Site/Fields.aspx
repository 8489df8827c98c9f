<%@ Page %>
<%@ Register TagPrefix="site" TagName="Inner" Src="Inner.ascx" %>
<html><body><form runat="server">
<div id="name"><sc:TextBoxLabel ID="Name" runat="server" Title="Name & city" Text="Ann" /></div>
<div id="inner"><site:Inner ID="Inner" runat="server" /></div>
<div id="note"><sc:LabelTextBox ID="Note" runat="server" Title="Note title" Text="Note text" /></div>
</form></body></html>
