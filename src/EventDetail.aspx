<%@ Page Language="C#" AutoEventWireup="false" Inherits="CalendarAdmin.EventEditorPage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Calendar Admin - Event</title>
    <link href="Styles.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="EventDetail" runat="server">
        <asp:Image ID="imgLogo" runat="server" ImageUrl="~/images/logo.svg" AlternateText="Calendar Admin" />
        <asp:LinkButton ID="lnkLogout" runat="server" Text="Log out" />
        <div class="nav">
            <asp:Button ID="btnEvent" runat="server" Text="Events" />
            <asp:Button ID="btnCategories" runat="server" Text="Categories" />
            <asp:Button ID="btnClosedDates" runat="server" Text="Closed Dates" />
            <asp:Button ID="btnUsers" runat="server" Text="Users" />
        </div>
        <h1>Event</h1>
        <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="~/Event.aspx" Text="&laquo; Back to the event list" />
        <asp:HiddenField ID="hdnUpdateEventId" runat="server" />
        <asp:HiddenField ID="hdnSubSave" runat="server" Value="N" />
        <asp:HiddenField ID="hdnSubSaveId" runat="server" />
        <p><asp:Label ID="lblMessage" runat="server" CssClass="message" /></p>
        <table class="form">
            <tr><td>Event title</td><td><asp:TextBox ID="txtEventTitle" runat="server" Width="400" /></td></tr>
            <tr><td>Category</td><td><asp:DropDownList ID="cboCategory" runat="server" /></td></tr>
            <tr><td>Short description</td><td><asp:TextBox ID="txtShortDescription" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
            <tr><td>Long description</td><td><asp:TextBox ID="txtLongDescription" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
            <tr><td></td><td>
                <asp:CheckBox ID="chkActive" runat="server" Text="Active" Checked="true" />
                <asp:CheckBox ID="chkComingSoon" runat="server" Text="Coming soon" />
                <asp:Label ID="lblComgSoonStatus" runat="server" Visible="false" Text="(the event's first day has come)" CssClass="message" />
                <asp:CheckBox ID="chkEveryDayAt" runat="server" Text="Every day" />
                <asp:CheckBox ID="chkDispDateRange" runat="server" Text="Show the date range" />
            </td></tr>
        </table>

        <h2>Date ranges</h2>
        <asp:GridView ID="grdAnotherDateRange" runat="server" AutoGenerateColumns="false" CssClass="grid" ShowHeader="false">
            <Columns>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:Label ID="lblDateRnjNo" runat="server" />
                        <asp:Label ID="lblDateRangeId" runat="server" Text='<%# Eval("date_range_id") %>' style="display:none" />
                    </ItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:DropDownList ID="cboStartMonth" runat="server" SelectedValue='<%# Eval("Start_Month") %>'><asp:ListItem>Month</asp:ListItem><asp:ListItem>January</asp:ListItem><asp:ListItem>February</asp:ListItem><asp:ListItem>March</asp:ListItem><asp:ListItem>April</asp:ListItem><asp:ListItem>May</asp:ListItem><asp:ListItem>June</asp:ListItem><asp:ListItem>July</asp:ListItem><asp:ListItem>August</asp:ListItem><asp:ListItem>September</asp:ListItem><asp:ListItem>October</asp:ListItem><asp:ListItem>November</asp:ListItem><asp:ListItem>December</asp:ListItem></asp:DropDownList>
                        <asp:DropDownList ID="cboStartDay" runat="server" SelectedValue='<%# Eval("Start_Day") %>'><asp:ListItem>Day</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
                        <asp:DropDownList ID="cboStartYear" runat="server" SelectedValue='<%# Eval("Start_Year") %>'><asp:ListItem>Year</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
                        to
                        <asp:DropDownList ID="cboEndMonth" runat="server" SelectedValue='<%# Eval("End_Month") %>'><asp:ListItem>Month</asp:ListItem><asp:ListItem>January</asp:ListItem><asp:ListItem>February</asp:ListItem><asp:ListItem>March</asp:ListItem><asp:ListItem>April</asp:ListItem><asp:ListItem>May</asp:ListItem><asp:ListItem>June</asp:ListItem><asp:ListItem>July</asp:ListItem><asp:ListItem>August</asp:ListItem><asp:ListItem>September</asp:ListItem><asp:ListItem>October</asp:ListItem><asp:ListItem>November</asp:ListItem><asp:ListItem>December</asp:ListItem></asp:DropDownList>
                        <asp:DropDownList ID="cboEndDay" runat="server" SelectedValue='<%# Eval("End_Day") %>'><asp:ListItem>Day</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
                        <asp:DropDownList ID="cboEndYear" runat="server" SelectedValue='<%# Eval("End_Year") %>'><asp:ListItem>Year</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
        <p><asp:Label ID="lblMaxDateRange" runat="server" Text="1" />.
                <asp:DropDownList ID="cboStartMonth" runat="server"><asp:ListItem>Month</asp:ListItem><asp:ListItem>January</asp:ListItem><asp:ListItem>February</asp:ListItem><asp:ListItem>March</asp:ListItem><asp:ListItem>April</asp:ListItem><asp:ListItem>May</asp:ListItem><asp:ListItem>June</asp:ListItem><asp:ListItem>July</asp:ListItem><asp:ListItem>August</asp:ListItem><asp:ListItem>September</asp:ListItem><asp:ListItem>October</asp:ListItem><asp:ListItem>November</asp:ListItem><asp:ListItem>December</asp:ListItem></asp:DropDownList>
                <asp:DropDownList ID="cboStartDay" runat="server"><asp:ListItem>Day</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
                <asp:DropDownList ID="cboStartYear" runat="server"><asp:ListItem>Year</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
                to
                <asp:DropDownList ID="cboEndMonth" runat="server"><asp:ListItem>Month</asp:ListItem><asp:ListItem>January</asp:ListItem><asp:ListItem>February</asp:ListItem><asp:ListItem>March</asp:ListItem><asp:ListItem>April</asp:ListItem><asp:ListItem>May</asp:ListItem><asp:ListItem>June</asp:ListItem><asp:ListItem>July</asp:ListItem><asp:ListItem>August</asp:ListItem><asp:ListItem>September</asp:ListItem><asp:ListItem>October</asp:ListItem><asp:ListItem>November</asp:ListItem><asp:ListItem>December</asp:ListItem></asp:DropDownList>
                <asp:DropDownList ID="cboEndDay" runat="server"><asp:ListItem>Day</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
                <asp:DropDownList ID="cboEndYear" runat="server"><asp:ListItem>Year</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem></asp:DropDownList>
            <asp:Button ID="btnAddAnotherDate" runat="server" Text="Add Another Date" /></p>
        <p>On
            <asp:CheckBox ID="chkSunday" runat="server" Text="Sundays" />
            <asp:CheckBox ID="chkMonday" runat="server" Text="Mondays" />
            <asp:CheckBox ID="chkTuesday" runat="server" Text="Tuesdays" />
            <asp:CheckBox ID="chkWednesday" runat="server" Text="Wednesdays" />
            <asp:CheckBox ID="chkThursdays" runat="server" Text="Thursdays" />
            <asp:CheckBox ID="chkFridays" runat="server" Text="Fridays" />
            <asp:CheckBox ID="chkSatardays" runat="server" Text="Saturdays" />
            at <asp:TextBox ID="txtTimeofDay" runat="server" /></p>

        <h2>Contacts</h2>
        <asp:GridView ID="grdContact" runat="server" AutoGenerateColumns="false" CssClass="grid" ShowHeader="false">
            <Columns>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:Label ID="lblContactNo" runat="server" />
                        <asp:Label ID="lblcontactid" runat="server" Text='<%# Eval("contact_id") %>' style="display:none" />
                        <asp:TextBox ID="txtCntName" runat="server" Text='<%# Eval("contact_name") %>' />
                        <asp:TextBox ID="txtContEmail" runat="server" Text='<%# Eval("contact_emailid") %>' />
                        <asp:TextBox ID="txtContPhone" runat="server" Text='<%# Eval("contact_phoneno") %>' />
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
        <p><asp:Label ID="lblContNo" runat="server" Text="1" />.
            Name <asp:TextBox ID="txtContactName" runat="server" />
            Email <asp:TextBox ID="txtContactEmail" runat="server" />
            Phone <asp:TextBox ID="txtContactPhoneNo" runat="server" />
            <asp:Button ID="btnAddAnotherContact" runat="server" Text="Add Another Contact" /></p>

        <h2>Web links</h2>
        <asp:GridView ID="grdUrl" runat="server" AutoGenerateColumns="false" CssClass="grid" ShowHeader="false">
            <Columns>
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:Label ID="lblNewUrl" runat="server" />
                        <asp:Label ID="lblNewUrlId" runat="server" Text='<%# Eval("url_id") %>' style="display:none" />
                        <asp:TextBox ID="txtNewUrlTitle" runat="server" Text='<%# Eval("url_title") %>' />
                        <asp:TextBox ID="txtNewUrlLink" runat="server" Text='<%# Eval("url_link") %>' Width="300" />
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
        <p><asp:Label ID="lblUrl" runat="server" Text="1" />.
            Title <asp:TextBox ID="txtUrlTitle" runat="server" />
            Link <asp:TextBox ID="txtUrlLink" runat="server" Width="300" />
            <asp:Button ID="btnAnotherUrl" runat="server" Text="Add Another Url" /></p>

        <h2>Sponsor logos</h2>
        <asp:DataList ID="dlSpnLogo" runat="server" RepeatDirection="Horizontal">
            <ItemTemplate>
                <asp:Image ID="imgSpnLogo" runat="server" Height="80" ImageUrl='<%# "showSponsorLogo.ashx?id=" + Eval("sponsors_id") %>' />
                <asp:LinkButton ID="lbtnDelImg" runat="server" Text="Delete" CommandArgument='<%# Eval("sponsors_id") %>' OnCommand="DeleteImg" />
            </ItemTemplate>
        </asp:DataList>
        <p><asp:FileUpload ID="fuSponsorsLogo" runat="server" />
            <asp:Button ID="btnAnotherSpLogo" runat="server" Text="Add Sponsor Logo" /></p>

        <h2>Event logos</h2>
        <asp:DataList ID="dlEventLogo" runat="server" RepeatDirection="Horizontal">
            <ItemTemplate>
                <asp:Image ID="imgEventLogo" runat="server" Height="80" ImageUrl='<%# "showEventLogo.ashx?id=" + Eval("event_logo_id") %>' />
                <asp:LinkButton ID="lbtnEvDelImg" runat="server" Text="Delete" CommandArgument='<%# Eval("event_logo_id") %>' OnCommand="lbtnEvDelImg_Command" />
            </ItemTemplate>
        </asp:DataList>
        <p><asp:FileUpload ID="fuEventsLogo" runat="server" />
            <asp:Button ID="btnAnotherEventLogo" runat="server" Text="Add Event Logo" /></p>

        <asp:Button ID="btnSaveEventDetail" runat="server" CommandName="Save" Text="Save >" />
    </form>
</body>
</html>
