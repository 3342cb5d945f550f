' Lists the active calendar events for a signed-in user in a grid and lets them soft-delete an
' event or open it for editing. Page_Load sets the connection string on the shared Conn and sends
' users with no session user id to the login page. Bind_EventsList_data fills grdEvents with each
' event's latest date range, and RowDataBound adds the client-side onclick calls to each row's
' delete and edit controls. Those calls put the chosen event id into hidden fields.
' btnModalDelete_Click and grdEvents_RowCommand later read those fields on postback.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class _Event
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents [Event] As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents SM_Category As Global.System.Web.UI.ScriptManager
    Protected WithEvents imgLogo As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lnkLogout As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnEvent As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnCategories As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClosedDates As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnUsers As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAddNewEvent As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdEvents As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents hdnEventId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnEventTitle As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblModal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnModalDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnModalCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents hdnEditEventId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents mpeCategory As Global.AjaxControlToolkit.ModalPopupExtender

    ''' <summary>
    ''' One connection per page instance, shared by the bind and delete methods. It has no
    ''' connection string until Page_Load assigns one, so both methods depend on Page_Load running
    ''' first.
    ''' </summary>
    Dim Conn As New SqlConnection()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ''''''''''''''''''' DataBase Connection '''''''''''''''''''''''
        Conn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString

        ' In Visual Basic, a missing session value compares equal to an empty string, so both
        ' cases send the user to the login page.
        If Session("user_id") = "" Then
            Response.Redirect("Login.aspx")
        Else
            ' The grid is bound only on the first request. Postbacks rely on view state, and the
            ' delete handler rebinds after its update.
            If Not IsPostBack Then
                Bind_EventsList_data()
            End If

            btnModalDelete.OnClientClick = String.Format("fnClickDelete('{0}','{1}')", btnModalDelete.UniqueID, "")
        End If
    End Sub

    ''' <summary>
    ''' Loads the rows for the grid. If the query fails it shows a message and leaves the grid
    ''' unchanged. If there are no rows it clears the grid and shows a no-records message.
    ''' </summary>
    Protected Sub Bind_EventsList_data()
        lblMessage.Text = ""
        Dim ds As New DataSet()

        ' Only rows with del_status 'True' are listed. For each event the joins pick the date
        ' range with the latest end_date, and a tie goes to the smallest date_range_id, so each
        ' event gives one row. Each date is shown as the weekday, the full month name and then the
        ' day and year. RIGHT(…, 9) on style 107 keeps the day and year and drops the short month
        ' name.
        Dim sql As String = "SELECT event_master.event_id,event_master.event_title, event_master.status, event_category.Category_text, DATENAME(weekday, daterange.start_date)+', '+DATENAME( MM, daterange.start_date) + RIGHT(CONVERT(VARCHAR(12), daterange.start_date, 107), 9) +'-'+  DATENAME(weekday, daterange.end_date)+', '+DATENAME( MM, daterange.end_date) + RIGHT(CONVERT(VARCHAR(12), daterange.end_date, 107), 9) AS st_end_date , event_master.is_everyday, event_master.iscoming_soon FROM event_category JOIN  event_master ON event_category.category_id = event_master.event_category  JOIN (select ed1.* from event_daterange ed1 join (select min (date_range_id) as date_range_id , event_id from (select ed.date_range_id, ed.event_id, ed.start_date, ed.end_date from event_daterange ed  inner join (SELECT MAX(event_daterange.end_date) AS end_date,event_daterange.event_id FROM event_master JOIN event_daterange ON event_master.event_id = event_daterange.event_id GROUP BY event_daterange.event_id ) dv on ed.event_id = dv.event_id and ed.end_date = dv.end_date) s1 group by event_id)s2 on ed1.date_range_id = s2.date_range_id)daterange ON daterange.event_id = event_master.event_id WHERE del_status='True' ORDER BY event_master.event_id "

        Dim da As SqlDataAdapter
        da = New SqlDataAdapter(sql, Conn)
        Try
            da.Fill(ds)
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        End Try
        If ds.Tables(0).Rows.Count > 0 Then
            grdEvents.DataSource = ds
            grdEvents.DataBind()
        Else
            ' Binding with no data source assigned gives an empty grid.
            grdEvents.DataBind()
            lblMessage.Text = "* No Records Found!"
        End If
    End Sub

    Protected Sub grdEvents_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) _
        Handles grdEvents.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then

            ' DataKeys Values(0) is the event id and Values(1) is the title. Single quotes in the
            ' title are escaped so they don't end the JavaScript string literal early.
            Dim deleteButton As HyperLink = DirectCast(e.Row.FindControl("delHyperLnk"), HyperLink)
            Dim editButton As ImageButton = DirectCast(e.Row.FindControl("editImgBtn"), ImageButton)
            deleteButton.Attributes.Add("onclick", "ShowMyModalPopup('" & grdEvents.DataKeys(e.Row.RowIndex).Values(0) & "','" & Replace(grdEvents.DataKeys(e.Row.RowIndex).Values(1), "'", "\'") & "')")
            ' This handler only sets client script. RowCommand later reads the edit id from
            ' hdnEditEventId, not from the row.
            editButton.Attributes.Add("onclick", "SaveEditEventId('" & grdEvents.DataKeys(e.Row.RowIndex).Values(0) & "')")
        End If
    End Sub

    Protected Sub btnModalDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnModalDelete.Click

        lblMessage.Text = ""
        Dim eventId As Integer
        ' The trimmed text is converted to Integer implicitly, so a value that isn't numeric
        ' raises an exception before the command is built.
        eventId = hdnEventId.Value.Trim

        ' This is a soft delete. Setting del_status to 'False' takes the event off the list but
        ' keeps its row in the table.
        Dim cmd As New SqlCommand("UPDATE event_master SET del_status='False' WHERE event_id = @event_id ", Conn)
        cmd.Parameters.AddWithValue("@event_id", eventId)
        Conn.Open()
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        Finally
            Conn.Close()
        End Try
        Bind_EventsList_data()
    End Sub

#Region "Navigation"
    Protected Sub btnEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEvent.Click
        ' Redirecting to this same page starts a fresh request, so the list is bound again.
        Response.Redirect("Event.aspx")

    End Sub

    Protected Sub btnCategories_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCategories.Click
        Response.Redirect("Category.aspx")
    End Sub

    Protected Sub btnClosedDates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClosedDates.Click
        Response.Redirect("ClosedDates.aspx")
    End Sub

    Protected Sub btnUsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUsers.Click
        Response.Redirect("Users.aspx")
    End Sub

    Protected Sub btnAddNewEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewEvent.Click
        Response.Redirect("EventDetail.aspx")
    End Sub
#End Region

    Protected Sub grdEvents_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles grdEvents.RowUpdating

    End Sub

    Protected Sub grdEvents_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdEvents.RowCommand

        If e.CommandName = "Edit" Then
            ' EventDetail.aspx gets the event to edit through Session("EVENT_ID"). The Add New
            ' button redirects there without setting this value.
            Session("EVENT_ID") = hdnEditEventId.Value
            Response.Redirect("EventDetail.aspx")
        End If
    End Sub

    ''' <summary>
    ''' With this handler present, the GridView doesn't throw for an unhandled Edit command.
    ''' </summary>
    Protected Sub grdEvents_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles grdEvents.RowEditing

    End Sub

    Protected Sub grdEvents_RowUpdated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdatedEventArgs) Handles grdEvents.RowUpdated

    End Sub

    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click
        ' Abandon removes user_id, so any later request to this page is sent to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub

    Protected Sub editImgBtn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

    End Sub

End Class
