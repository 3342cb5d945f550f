<%@ Page Language="C#" AutoEventWireup="false" Inherits="CalendarAdmin.CategoryPage" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<%@ Register Assembly="CalendarAdmin" Namespace="CalendarAdmin" TagPrefix="cal" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Calendar Admin - Categories</title>
    <link href="Styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function ShowMyModalPopup(id, title) {
            document.getElementById('hdnCatId').value = id;
            document.getElementById('hdnCatTitle').value = title;
            document.getElementById('lblModal').textContent = 'Delete the category "' + title + '"?';
            $find('mpeCategory').show();
        }
        function fnClickDelete(uniqueId, arg) {
            $find('mpeCategory').hide();
            // this postback takes the place of the image button's own submit
            if (window.event) window.event.preventDefault();
            __doPostBack(uniqueId, arg);
        }
    </script>
</head>
<body>
    <form id="Category" runat="server">
        <asp:ScriptManager ID="SM_Category" runat="server" />
        <asp:Image ID="imgLogo" runat="server" ImageUrl="~/images/logo.svg" AlternateText="Calendar Admin" />
        <asp:LinkButton ID="lnkLogout" runat="server" Text="Log out" />
        <div class="nav">
            <asp:Button ID="btnEvent" runat="server" Text="Events" />
            <asp:Button ID="btnCategories" runat="server" Text="Categories" />
            <asp:Button ID="btnClosedDates" runat="server" Text="Closed Dates" />
            <asp:Button ID="btnUsers" runat="server" Text="Users" />
        </div>
        <h1>Categories</h1>
        <asp:Button ID="btnAddCategory" runat="server" Text="Add Category" />
        <asp:Label ID="lblMessage" runat="server" CssClass="message" />
        <cal:FooterGridView ID="grdCategory" runat="server" AutoGenerateColumns="false" ShowFooter="true"
            DataKeyNames="category_id,category_text" CssClass="grid">
            <Columns>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:LinkButton ID="btnarrow" runat="server" CommandName="Update" Text="&#8593; Up" ToolTip="Move up" />
                    </ItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="Category">
                    <ItemTemplate>
                        <asp:TextBox ID="txtCatTitle" runat="server" ReadOnly="true" Width="310" Text='<%# Eval("category_text") %>' />
                    </ItemTemplate>
                    <FooterTemplate>
                        <asp:TextBox ID="txtCatTitle" runat="server" Width="310" />
                    </FooterTemplate>
                </asp:TemplateField>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:HyperLink ID="delHyperLnk" runat="server" NavigateUrl="#" Text="Delete" />
                    </ItemTemplate>
                    <FooterTemplate>
                        <asp:Button ID="btnAddNew" runat="server" CommandName="AddNew" Text="Add" />
                    </FooterTemplate>
                </asp:TemplateField>
            </Columns>
        </cal:FooterGridView>
        <asp:Button ID="btnSave" runat="server" Text="Save" />
        <asp:HiddenField ID="hdnCatTitle" runat="server" />
        <asp:HiddenField ID="hdnCatId" runat="server" />
        <asp:Panel ID="Panel1" runat="server" CssClass="modalPopup">
            <p><asp:Label ID="lblModal" runat="server" /></p>
            <p><asp:Label ID="lblModalInfo" runat="server" Text="The category leaves the list; its events keep it." /></p>
            <asp:ImageButton ID="btnModalDelete" runat="server" ImageUrl="~/images/delete.svg" AlternateText="Delete" />
            <asp:ImageButton ID="btnModalCancel" runat="server" ImageUrl="~/images/cancel.svg" AlternateText="Cancel" />
        </asp:Panel>
        <ajax:ModalPopupExtender ID="mpeCategory" runat="server" BehaviorID="mpeCategory" PopupControlID="Panel1"
            CancelControlID="btnModalCancel" BackgroundCssClass="modalBackground" />
    </form>
</body>
</html>
