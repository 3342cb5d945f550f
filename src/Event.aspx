<%@ Page Language="C#" AutoEventWireup="false" Inherits="CalendarAdmin._Event" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Calendar Admin - Events</title>
    <link href="Styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function ShowMyModalPopup(id, title) {
            document.getElementById('hdnEventId').value = id;
            document.getElementById('hdnEventTitle').value = title;
            document.getElementById('lblModal').textContent = 'Delete the event "' + title + '"?';
            $find('mpeEvent').show();
        }
        function fnClickDelete(uniqueId, arg) {
            $find('mpeEvent').hide();
            // this postback takes the place of the image button's own submit
            if (window.event) window.event.preventDefault();
            __doPostBack(uniqueId, arg);
        }
        function SaveEditEventId(id) {
            document.getElementById('hdnEditEventId').value = id;
        }
    </script>
</head>
<body>
    <form id="Event" runat="server">
        <asp:ScriptManager ID="SM_Category" runat="server" />
        <asp:Image ID="imgLogo" runat="server" ImageUrl="~/images/logo.svg" AlternateText="Calendar Admin" />
        <asp:LinkButton ID="lnkLogout" runat="server" Text="Log out" />
        <div class="nav">
            <asp:Button ID="btnEvent" runat="server" Text="Events" />
            <asp:Button ID="btnCategories" runat="server" Text="Categories" />
            <asp:Button ID="btnClosedDates" runat="server" Text="Closed Dates" />
            <asp:Button ID="btnUsers" runat="server" Text="Users" />
        </div>
        <h1>Events</h1>
        <asp:Button ID="btnAddNewEvent" runat="server" Text="Add New Event" />
        <asp:Label ID="lblMessage" runat="server" CssClass="message" />
        <asp:GridView ID="grdEvents" runat="server" AutoGenerateColumns="false" DataKeyNames="event_id,event_title" CssClass="grid">
            <Columns>
                <asp:BoundField DataField="event_title" HeaderText="Event" />
                <asp:BoundField DataField="Category_text" HeaderText="Category" />
                <asp:BoundField DataField="st_end_date" HeaderText="Dates" />
                <asp:CheckBoxField DataField="status" HeaderText="Active" />
                <asp:CheckBoxField DataField="is_everyday" HeaderText="Every Day" />
                <asp:CheckBoxField DataField="iscoming_soon" HeaderText="Coming Soon" />
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:ImageButton ID="editImgBtn" runat="server" CommandName="Edit" OnClick="editImgBtn_Click" ImageUrl="~/images/edit.svg" AlternateText="Edit" />
                        <asp:HyperLink ID="delHyperLnk" runat="server" NavigateUrl="#" Text="Delete" />
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
        <asp:HiddenField ID="hdnEditEventId" runat="server" />
        <asp:HiddenField ID="hdnEventId" runat="server" />
        <asp:HiddenField ID="hdnEventTitle" runat="server" />
        <asp:Panel ID="Panel1" runat="server" CssClass="modalPopup">
            <p><asp:Label ID="lblModal" runat="server" /></p>
            <asp:ImageButton ID="btnModalDelete" runat="server" ImageUrl="~/images/delete.svg" AlternateText="Delete" />
            <asp:ImageButton ID="btnModalCancel" runat="server" ImageUrl="~/images/cancel.svg" AlternateText="Cancel" />
        </asp:Panel>
        <ajax:ModalPopupExtender ID="mpeCategory" runat="server" BehaviorID="mpeEvent" PopupControlID="Panel1"
            CancelControlID="btnModalCancel" BackgroundCssClass="modalBackground" />
    </form>
</body>
</html>
