<%@ Page Inherits="_changepwd" %>
<head runat="server"></head>
<form id="form1" runat="server">
<%= mUserPanel %>
<p>User Code <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" />
<p>User Name <asp:TextBox ID="TextBox2" runat="server" ReadOnly="true" />
<p>Old Password <asp:TextBox ID="TextBox3" runat="server" TextMode="Password" />
<p>New Password <asp:TextBox ID="TextBox4" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator01" runat="server" ControlToValidate="TextBox4" ErrorMessage="New Password is required" />
<p>Confirm Password <asp:TextBox ID="TextBox5" runat="server" TextMode="Password" />
<asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TextBox5" ControlToCompare="TextBox4" ErrorMessage="Passwords differ" />
<p><asp:Label ID="lblMsg" runat="server" />
<asp:ValidationSummary ID="ValidationSummary01" runat="server" />
<asp:Button ID="cmdSubmit" runat="server" Text="Submit" />
<asp:Button ID="cmdCancel" runat="server" Text="Cancel" CausesValidation="false" />
</form>
