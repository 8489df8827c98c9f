<%@ Control %>
<sc:TextBoxLabel ID="City" runat="server" Title="City" Text="Oslo" />
