<%@ Page Language="C#" AutoEventWireup="false" Inherits="Login" %>
<%-- Stand-in for the program's sign-in page, which is not part of this code: no password, no user list. --%>
<!DOCTYPE html>
<html>
<head runat="server"><title>Sign in (stand-in)</title></head>
<body>
    <form id="form1" runat="server">
        <h2>Sign in (stand-in)</h2>
        <p>User code <asp:TextBox ID="txtUserCode" runat="server" /></p>
        <p>HO code <asp:TextBox ID="txtHoCode" runat="server" /></p>
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" />
        <asp:Label ID="lblMessage" runat="server" />
    </form>
</body>
</html>
