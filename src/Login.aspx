<%@ Page Inherits="_Login" %>
<form id="form1" runat="server">
<p>User Code <asp:TextBox ID="TextBox1" runat="server" />
<p>Password <asp:TextBox ID="TextBox2" runat="server" TextMode="Password" />
<p><asp:Label ID="lblMsg" runat="server" />
<asp:Button ID="cmdLogin" runat="server" Text="Login" />
</form>
