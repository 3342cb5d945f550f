<%@ Page Language="C#" AutoEventWireup="false" Inherits="CalendarAdmin.Users" %>
<%@ Register Assembly="CalendarAdmin" Namespace="CalendarAdmin" TagPrefix="cal" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Calendar Admin - Users</title>
    <link href="Styles.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="UserForm" runat="server">
        <asp:Image ID="imgLogo" runat="server" ImageUrl="~/images/logo.svg" AlternateText="Calendar Admin" />
        <asp:LinkButton ID="lnkLogout" runat="server" Text="Log out" />
        <div class="nav">
            <asp:Button ID="btnEvent" runat="server" Text="Events" />
            <asp:Button ID="btnCategories" runat="server" Text="Categories" />
            <asp:Button ID="btnClosedDates" runat="server" Text="Closed Dates" />
            <asp:Button ID="btnUsers" runat="server" Text="Users" />
        </div>
        <h1>Users</h1>
        <asp:Label ID="lbl_alert_message" runat="server" CssClass="message" />
        <asp:Button ID="btnAddUser" runat="server" Text="Add User" />
        <cal:FooterGridView ID="gdv_user" runat="server" AutoGenerateColumns="false" ShowFooter="true" CssClass="grid">
            <Columns>
                <asp:TemplateField HeaderText="Id">
                    <ItemTemplate>
                        <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' />
                    </EditItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="User Id">
                    <ItemTemplate>
                        <asp:Label ID="lbl_userid" runat="server" Text='<%# Eval("UserID") %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:TextBox ID="txt_userid" runat="server" Text='<%# Eval("UserID") %>' />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txt_newuserid" runat="server" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="Password">
                    <ItemTemplate>
                        <asp:Label ID="lbl_password" runat="server" Text="******" />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:TextBox ID="txt_password" runat="server" Text='<%# Eval("UPassword") %>' />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txt_newpassword" runat="server" TextMode="Password" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="User Type">
                    <ItemTemplate>
                        <asp:Label ID="lbl_utype" runat="server" Text='<%# Eval("user_type").ToString() == "a" ? "Administrator" : "User" %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:DropDownList ID="ddl_utype" runat="server" SelectedValue='<%# Eval("user_type") %>'>
                            <asp:ListItem Value="a" Text="Administrator" />
                            <asp:ListItem Value="u" Text="User" />
                        </asp:DropDownList>
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:DropDownList ID="ddlNew_utype" runat="server">
                            <asp:ListItem Value="u" Text="User" />
                            <asp:ListItem Value="a" Text="Administrator" />
                        </asp:DropDownList>
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="First Name">
                    <ItemTemplate>
                        <asp:Label ID="lbl_fname" runat="server" Text='<%# Eval("UserFirstName") %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:TextBox ID="txt_fname" runat="server" Text='<%# Eval("UserFirstName") %>' />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txt_newfname" runat="server" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="Last Name">
                    <ItemTemplate>
                        <asp:Label ID="lbl_lname" runat="server" Text='<%# Eval("UserLastName") %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:TextBox ID="txt_lname" runat="server" Text='<%# Eval("UserLastName") %>' />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txt_newlastname" runat="server" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="Email">
                    <ItemTemplate>
                        <asp:Label ID="lbl_email" runat="server" Text='<%# Eval("UserEmailid") %>' />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:TextBox ID="txt_email" runat="server" Text='<%# Eval("UserEmailid") %>' />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txt_newemail" runat="server" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:BoundField DataField="Createdby" HeaderText="Created By" ReadOnly="true" />
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:LinkButton ID="lnkEdit" runat="server" CommandName="Edit" Text="Edit" />
                        <asp:LinkButton ID="lnkDelete" runat="server" CommandName="Delete" Text="Delete" />
                    </ItemTemplate>
                    <EditItemTemplate>
                        <asp:LinkButton ID="lnkUpdate" runat="server" CommandName="Update" Text="Update" />
                        <asp:LinkButton ID="lnkCancel" runat="server" CommandName="Cancel" Text="Cancel" />
                    </EditItemTemplate>
                    <FooterTemplate>
                        <asp:Button ID="btnInsert" runat="server" CommandName="Insert" Text="Insert" />
                    </FooterTemplate>
                </asp:TemplateField>
            </Columns>
        </cal:FooterGridView>
    </form>
</body>
</html>
