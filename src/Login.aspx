<%@ Page Language="C#" AutoEventWireup="false" Inherits="CalendarAdmin.Login" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Calendar Admin - Sign in</title>
    <link href="Styles.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server" defaultbutton="btnLogin">
        <div class="login">
            <asp:Image ID="imgLogo" runat="server" ImageUrl="~/images/logo.svg" AlternateText="Calendar Admin" />
            <h1>Sign in</h1>
            <asp:Label ID="lbl_alert_message" runat="server" CssClass="message" />
            <p><label for="txtUserName">User Id</label><br />
                <asp:TextBox ID="txtUserName" runat="server" /></p>
            <p><label for="txtPassword">Password</label><br />
                <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></p>
            <asp:Button ID="btnLogin" runat="server" Text="Sign in" />
        </div>
    </form>
</body>
</html>
