' Creates or edits one calendar event and its child rows (date ranges, contacts, links, sponsor
' logos and event logos) in SQL Server. Page_Load checks the login and, when Session("EVENT_ID")
' is set, switches the save button to Update and fills the form, keeping the id in
' hdnUpdateEventId. The save button writes the master row and any filled-in child entry in one
' transaction. Each add-another button inserts one child row for a known event, or for a new event
' runs the save handler first and keeps the new id in hdnSubSaveId. All methods share one
' SqlConnection and report problems through lblMessage.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

''' <summary>
''' Its own fields live for one request only; anything that must survive a postback is held in the
''' hidden fields, in control view state or in the session.
''' </summary>
Public Class EventEditorPage
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents EventDetail As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents imgLogo As System.Web.UI.WebControls.Image
    Protected WithEvents lnkLogout As System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnEvent As System.Web.UI.WebControls.Button
    Protected WithEvents btnCategories As System.Web.UI.WebControls.Button
    Protected WithEvents btnClosedDates As System.Web.UI.WebControls.Button
    Protected WithEvents btnUsers As System.Web.UI.WebControls.Button
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    ''' <summary>
    ''' Id of the event being edited. Bind_For_Edit sets it from the session. Because it is a posted
    ''' form field, it keeps the id on later postbacks after Session("EVENT_ID") has been cleared.
    ''' Every bind and insert method prefers it over hdnSubSaveId.
    ''' </summary>
    Protected WithEvents hdnUpdateEventId As System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Set to Y only while an add-another handler runs, and back to N when it ends.
    ''' btnSaveEventDetail_Click reads it to decide whether to keep the new event id and stay on the
    ''' page, or to redirect.
    ''' </summary>
    Protected WithEvents hdnSubSave As System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label
    Protected WithEvents chkActive As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkComingSoon As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblComgSoonStatus As System.Web.UI.WebControls.Label
    Protected WithEvents chkEveryDayAt As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkDispDateRange As System.Web.UI.WebControls.CheckBox
    Protected WithEvents grdAnotherDateRange As System.Web.UI.WebControls.GridView
    Protected WithEvents lblMaxDateRange As System.Web.UI.WebControls.Label
    Protected WithEvents cboStartMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cboStartDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cboStartYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cboEndMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cboEndDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cboEndYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnAddAnotherDate As System.Web.UI.WebControls.Button
    Protected WithEvents chkSunday As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkMonday As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkTuesday As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkWednesday As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkThursdays As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFridays As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSatardays As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtTimeofDay As System.Web.UI.WebControls.TextBox
    Protected WithEvents grdUrl As System.Web.UI.WebControls.GridView
    Protected WithEvents lblUrl As System.Web.UI.WebControls.Label
    Protected WithEvents txtUrlTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUrlLink As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAnotherUrl As System.Web.UI.WebControls.Button
    Protected WithEvents fuSponsorsLogo As System.Web.UI.WebControls.FileUpload
    Protected WithEvents btnAnotherSpLogo As System.Web.UI.WebControls.Button
    Protected WithEvents dlSpnLogo As System.Web.UI.WebControls.DataList
    Protected WithEvents txtEventTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCategory As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtShortDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLongDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents grdContact As System.Web.UI.WebControls.GridView
    Protected WithEvents lblContNo As System.Web.UI.WebControls.Label
    Protected WithEvents txtContactName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtContactEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtContactPhoneNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddAnotherContact As System.Web.UI.WebControls.Button
    Protected WithEvents fuEventsLogo As System.Web.UI.WebControls.FileUpload
    Protected WithEvents btnAnotherEventLogo As System.Web.UI.WebControls.Button
    Protected WithEvents dlEventLogo As System.Web.UI.WebControls.DataList
    ''' <summary>
    ''' Id of a new event whose master row was created by an add-another click before the full save.
    ''' While it is non-empty, the save handler updates that row instead of inserting another, and
    ''' the add-another handlers insert child rows for it directly.
    ''' </summary>
    Protected WithEvents hdnSubSaveId As System.Web.UI.WebControls.HiddenField
    Protected WithEvents btnSaveEventDetail As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' One connection for the whole request, shared by every method. Methods open it when they need
    ''' a command and close it in Finally blocks. SqlDataAdapter.Fill opens and closes a closed
    ''' connection by itself, so the bind methods still work after another method has closed it.
    ''' </summary>
    Dim Conn As New SqlConnection
    Dim eventId As Integer
    ''' <summary>
    ''' StartDate and EndDate are filled by Validate_Date and read by the code that inserts a new
    ''' date range, so Validate_Date must run first in the same request. If all six lists are left
    ''' on their placeholders, both keep their default value.
    ''' </summary>
    Dim StartDate As DateTime
    Dim EndDate As DateTime

    ''' <summary>
    ''' Runs before any button handler. The connection string comes from the CalendarConnStr
    ''' configuration entry, and the connection is closed again before the method returns, so each
    ''' handler opens it itself.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Conn.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        Conn.Open()
        txtEventTitle.Focus()

        ' A missing or empty user_id in the session means no one is logged in. Response.Redirect
        ' with one argument ends the response, so nothing below runs.
        If (Session("user_id") = "") Then
            Conn.Close()
            Response.Redirect("Login.aspx")
        Else

            ' The category list is bound only on the first request; on postbacks it is restored
            ' from view state. On a first visit this Bind_Contact_Data call binds nothing, because
            ' neither hidden id has been set yet.
            If Not IsPostBack Then
                Bind_Category_data()
                Bind_Contact_Data()
            End If

            ' Session("EVENT_ID") is non-empty only on the request that opens an event for
            ' editing, because Bind_For_Edit clears it. The command name set here is kept in the
            ' button's view state, so later postbacks still take the Update path of the save
            ' handler.
            If (Session("EVENT_ID") <> "") Then

                ''EVENT DETAIL BEING EDITED!
                btnSaveEventDetail.CommandName = "Update"
                btnSaveEventDetail.Text = "Update >"
                ' Bind_For_Edit must run first. It copies the id into hdnUpdateEventId, which the
                ' bind calls after it and Check_Coming_Soon all read, and this is why
                ' Bind_Contact_Data runs a second time here.
                Bind_For_Edit()
                Bind_Contact_Data()
                Bind_AddAnother_DateRange_to_Grid()
                Bind_url_Data()

                Check_Coming_Soon()

            End If
            Conn.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows lblComgSoonStatus when the event's earliest date range starts today or earlier. For
    ''' example, with ranges starting tomorrow and next week the minimum is tomorrow, so the label
    ''' is left as it is; if one started yesterday, the label becomes visible. This method only ever
    ''' turns the label on, never off.
    ''' </summary>
    Protected Sub Check_Coming_Soon()
        ' hdnUpdateEventId must already hold a number. Both callers run after it has been filled.
        Dim eventId As Integer = hdnUpdateEventId.Value
        Dim Min_start_date As DateTime
        Dim cmdDateRange As New SqlCommand()

        ' The update path calls this while the connection is still open after Commit, so it is
        ' opened only when needed. Finally closes it in either case.
        If Conn.State <> ConnectionState.Open Then
            Conn.Open()
        End If

        cmdDateRange.Connection = Conn
        cmdDateRange.CommandText = "SELECT MIN(start_date) FROM event_daterange WHERE event_id=" & eventId & ""
        Try
            ' MIN returns NULL when the event has no date ranges. Such an event has no first day
            ' yet, so it is taken as still to come.
            Dim minStart As Object = cmdDateRange.ExecuteScalar()
            Min_start_date = If(IsDBNull(minStart), Date.MaxValue, minStart)

            If Min_start_date <= Now.Date Then
                lblComgSoonStatus.Visible = True
            End If
            cmdDateRange.ExecuteNonQuery()
        Catch ex As Exception
            ' A failure only sets a message. The caller is not told and carries on.
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        Finally
            Conn.Close()
            cmdDateRange.CommandText = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each of the four navigation buttons leaves the page without saving, so anything typed but
    ''' not saved is dropped.
    ''' </summary>
    Protected Sub btnEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEvent.Click
        Response.Redirect("Event.aspx")
    End Sub

    Protected Sub btnCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCategories.Click
        Response.Redirect("Category.aspx")
    End Sub

    Protected Sub btnClosedDates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClosedDates.Click
        Response.Redirect("ClosedDates.aspx")
    End Sub

    Protected Sub btnUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUsers.Click
        Response.Redirect("Users.aspx")
    End Sub

    ''' <summary>
    ''' Loads the event named by Session("EVENT_ID") into the form, reading each bit column into its
    ''' check box. The stored category must be one of the active categories bound by
    ''' Bind_Category_data, because setting SelectedValue to a value that is not in the list throws.
    ''' </summary>
    Protected Sub Bind_For_Edit()

        ' From here on the hidden field carries the id, because the session value is cleared at
        ' the end of this method.
        hdnUpdateEventId.Value = Session("EVENT_ID")

        Dim ds As New DataSet()
        Dim query As String = "select event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing,dt_range_status from event_master where event_id=@event_id"
        Dim sda As New SqlDataAdapter(query, Conn)
        sda.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())

        sda.Fill(ds)

        ' An unknown id returns no rows and leaves the form as it is. The id is still kept for the
        ' later binds.
        If ds.Tables(0).Rows.Count > 0 Then
            txtEventTitle.Text = ds.Tables(0).Rows(0).Item("event_title")
            cboCategory.SelectedValue = ds.Tables(0).Rows(0).Item("event_category")
            txtShortDescription.Text = ds.Tables(0).Rows(0).Item("short_description")
            txtLongDescription.Text = ds.Tables(0).Rows(0).Item("long_description")
            If ds.Tables(0).Rows(0).Item("status") = True Then
                chkActive.Checked = True
            Else
                chkActive.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("iscoming_soon") = True Then
                chkComingSoon.Checked = True
            Else
                chkComingSoon.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("is_everyday") = True Then
                chkEveryDayAt.Checked = True
            Else
                chkEveryDayAt.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_sundays") = True Then
                chkSunday.Checked = True
            Else
                chkSunday.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_mondays") = True Then
                chkMonday.Checked = True
            Else
                chkMonday.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_tuesdays") = True Then
                chkTuesday.Checked = True
            Else
                chkTuesday.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_wednesdays") = True Then
                chkWednesday.Checked = True
            Else
                chkWednesday.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_thursdays") = True Then
                chkThursdays.Checked = True
            Else
                chkThursdays.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_fridays") = True Then
                chkFridays.Checked = True
            Else
                chkFridays.Checked = False
            End If

            If ds.Tables(0).Rows(0).Item("on_saturdays") = True Then
                chkSatardays.Checked = True
            Else
                chkSatardays.Checked = False
            End If

            ' dt_range_status may be NULL. It is replaced with "False" in the DataTable, so the
            ' comparison below reads it as unchecked instead of failing on DBNull.
            If IsDBNull(ds.Tables(0).Rows(0).Item("dt_range_status")) Then
                ds.Tables(0).Rows(0).Item("dt_range_status") = "False"
            End If
            If ds.Tables(0).Rows(0).Item("dt_range_status") = True Then
                chkDispDateRange.Checked = True
            Else
                chkDispDateRange.Checked = False
            End If

            txtTimeofDay.Text = ds.Tables(0).Rows(0).Item("timing")
        End If
        ' The connection is closed before the logo binds, whose Fill calls reopen it as needed.
        Conn.Close()

        Bind_For_DisplaySponsorLogo()
        Bind_For_DisplayEventsLogo()

        ' Clearing the session value stops later postbacks from loading the stored values over the
        ' user's edits.
        Session("EVENT_ID") = ""
    End Sub

    ''' <summary>
    ''' Fills the category list with active categories in display order. Items.Insert with a plain
    ''' string adds an item whose text and value are both that string, so the placeholder's value is
    ''' "Choose a Category", which Validate_Form tests for. With no active categories, the only item
    ''' is "No Record Found".
    ''' </summary>
    Protected Sub Bind_Category_data()
        Dim ds As New DataSet()
        Dim query As String = "select category_id,category_text FROM event_category where status='True' order by display_order"
        Dim sda As New SqlDataAdapter(query, Conn)
        sda.Fill(ds)

        If ds.Tables(0).Rows.Count > 0 Then
            cboCategory.DataSource = ds
            cboCategory.DataTextField = "category_text"
            cboCategory.DataValueField = "category_id"
            cboCategory.DataBind()
            cboCategory.Items.Insert(0, "Choose a Category")
        Else
            cboCategory.Items.Insert(0, "No Record Found")
        End If
    End Sub

    ''' <summary>
    ''' Saves the form. It runs for the main button and is also called by the add-another handlers
    ''' with their own button as sender, which the Select Case blocks use to pick the child sections
    ''' to write. CommandName Save means a new event; Update means an event opened for editing.
    ''' </summary>
    Protected Sub btnSaveEventDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveEventDetail.Click
        lblMessage.Text = ""

        ' Each flag copies one check box. When a Boolean is concatenated into the SQL text it
        ' becomes 'True' or 'False', which SQL Server converts to a bit value.
        Dim daterng_status As Boolean
        Dim coming_soon As Boolean
        Dim eve_day As Boolean
        Dim sun_day As Boolean
        Dim mon_day As Boolean
        Dim tue_day As Boolean
        Dim wed_day As Boolean
        Dim thurs_day As Boolean
        Dim fri_day As Boolean
        Dim sat_day As Boolean
        Dim activestatus As Boolean


        If chkActive.Checked = True Then
            activestatus = True
        Else
            activestatus = False
        End If


        If chkComingSoon.Checked = True Then
            coming_soon = True
        Else
            coming_soon = False
        End If

        If chkActive.Checked = True Then
            activestatus = True
        Else
            activestatus = False
        End If

        If chkEveryDayAt.Checked = True Then
            eve_day = True
        Else
            eve_day = False
        End If

        If chkSunday.Checked = True Then
            sun_day = True
        Else
            sun_day = False
        End If

        If chkMonday.Checked = True Then
            mon_day = True
        Else
            mon_day = False
        End If

        If chkTuesday.Checked = True Then
            tue_day = True
        Else
            tue_day = False
        End If

        If chkWednesday.Checked = True Then
            wed_day = True
        Else
            wed_day = False
        End If

        If chkThursdays.Checked = True Then
            thurs_day = True
        Else
            thurs_day = False
        End If

        If chkFridays.Checked = True Then
            fri_day = True
        Else
            fri_day = False
        End If

        If chkSatardays.Checked = True Then
            sat_day = True
        Else
            sat_day = False
        End If

        If chkDispDateRange.Checked = True Then
            daterng_status = True
        Else
            daterng_status = False
        End If

        ' In the Save path, the master row is inserted, or updated when an earlier add-another
        ' click created it. Then the child rows are written in the same transaction, so a failure
        ' leaves none of them.
        If btnSaveEventDetail.CommandName = "Save" Then

            ' Validate_Form appends its messages to lblMessage, which was cleared at the top of
            ' this method.
            If Validate_Form() = True Then
                Dim cmdInsert As New SqlCommand()
                Conn.Open()
                cmdInsert.Connection = Conn

                Dim sqltran As SqlTransaction

                ' Every command in this path must carry this transaction, because SqlClient
                ' refuses to run a command on a connection with a pending local transaction unless
                ' the command's Transaction is set.
                sqltran = Conn.BeginTransaction

                cmdInsert.Transaction = sqltran

                Dim eid As Integer
                Try

                    ' An empty hdnSubSaveId means no master row exists yet for this form, so one
                    ' is inserted. Otherwise the row created earlier is updated.
                    If hdnSubSaveId.Value = "" Then
                        cmdInsert.Parameters.Clear()
                        cmdInsert.CommandText = "insert into event_master(event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing,created_by,created_on,del_status,dt_range_status) " & " VALUES (@event_title , @event_category, @short_description, @long_description, '" & activestatus & "', '" & coming_soon & "', '" & eve_day & "','" & sun_day & "','" & mon_day & "','" & tue_day & "','" & wed_day & "','" & thurs_day & "'," & "'" & fri_day & "','" & sat_day & "',@timing,@created_by,getdate(),'True','" & daterng_status & "'); select scope_identity()"
                        cmdInsert.Parameters.AddWithValue("@event_title", Me.txtEventTitle.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                        cmdInsert.Parameters.AddWithValue("@short_description", Me.txtShortDescription.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@long_description", Me.txtLongDescription.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@created_by", Session("user_id"))
                        ' The insert gives back the new row's identity. Every child row below is
                        ' keyed to eid.
                        eid = cmdInsert.ExecuteScalar()
                    Else
                        cmdInsert.Parameters.Clear()
                        cmdInsert.CommandText = "UPDATE event_master SET event_title=@event_title," & "event_category =@event_category, short_description=@short_description ," & "long_description =@long_description, status = '" & activestatus & "'," & "iscoming_soon = '" & coming_soon & "',is_everyday='" & eve_day & "'," & "on_sundays='" & sun_day & "', on_mondays='" & mon_day & "'," & "on_tuesdays='" & tue_day & "', on_wednesdays='" & wed_day & "'," & "on_thursdays='" & thurs_day & "', on_fridays='" & fri_day & "', " & "on_saturdays='" & sat_day & "', timing=@timing," & "created_by=@created_by ,dt_range_status='" & daterng_status & "' " & "WHERE event_id=@event_id "
                        cmdInsert.Parameters.AddWithValue("@event_title", Me.txtEventTitle.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                        cmdInsert.Parameters.AddWithValue("@short_description", Me.txtShortDescription.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@long_description", Me.txtLongDescription.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@created_by", Session("user_id"))
                        cmdInsert.Parameters.AddWithValue("@event_id", hdnSubSaveId.Value.Trim())
                        cmdInsert.ExecuteNonQuery()
                        ' The hidden field holds the id as text, which is converted here to
                        ' Integer.
                        eid = hdnSubSaveId.Value
                    End If

                    ' The main button writes every filled-in child section; an add-another button
                    ' writes only its own kind. For example, a first click on btnAnotherUrl for a
                    ' new event inserts the master row and the link, and skips the date, contact
                    ' and logo blocks.
                    Select Case DirectCast(sender, Button).ID
                        Case "btnSaveEventDetail", "btnAddAnotherDate"
                            If Not Me.Validate_Date() Then
                                ' Exit Sub skips Commit, and closing the connection in Finally
                                ' rolls the pending transaction back, so the master row just
                                ' written is gone and hdnSubSaveId keeps what it held before.
                                Exit Sub
                            Else
                                ' A range is inserted only when at least one list has left its
                                ' placeholder. Validate_Date has already parsed StartDate and
                                ' EndDate from those lists.
                                If Me.cboStartMonth.SelectedValue <> "Month" Or Me.cboStartDay.SelectedValue <> "Day" Or Me.cboStartYear.SelectedValue <> "Year" Or Me.cboEndMonth.SelectedValue <> "Month" Or Me.cboEndDay.SelectedValue <> "Day" Or Me.cboEndYear.SelectedValue <> "Year" Then
                                    cmdInsert.CommandText = "insert into event_daterange(event_id, start_date, end_date) VALUES (" & eid & ", '" & StartDate & " ' , '" & EndDate & " ') "
                                    cmdInsert.ExecuteNonQuery()
                                End If
                            End If
                    End Select

                    Select Case DirectCast(sender, Button).ID
                        Case "btnSaveEventDetail", "btnAddAnotherContact"
                            ' As with the date check, a failed validation exits inside the Try.
                            ' The connection closes in Finally with the transaction uncommitted,
                            ' and lblMessage keeps the validator's message.
                            If Not Me.Validate_Contact(Me.txtContactName.Text.Trim(), Me.txtContactEmail.Text.Trim(), Me.txtContactPhoneNo.Text.Trim()) Then
                                Exit Sub
                            Else
                                ' Only an entry with at least one filled field is inserted. All
                                ' three fields empty passes validation and writes nothing.
                                If Me.txtContactName.Text.Trim() <> "" Or Me.txtContactEmail.Text.Trim() <> "" Or Me.txtContactPhoneNo.Text.Trim() <> "" Then
                                    cmdInsert.Parameters.Clear()
                                    cmdInsert.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (" & eid & ", @contact_name , @contact_emailid , @contact_phoneno) "
                                    cmdInsert.Parameters.AddWithValue("@contact_name", Me.txtContactName.Text.Trim())
                                    cmdInsert.Parameters.AddWithValue("@contact_emailid", Me.txtContactEmail.Text.Trim())
                                    cmdInsert.Parameters.AddWithValue("@contact_phoneno", Me.txtContactPhoneNo.Text.Trim())
                                    cmdInsert.ExecuteNonQuery()
                                End If
                            End If
                    End Select

                    Select Case DirectCast(sender, Button).ID
                        Case "btnSaveEventDetail", "btnAnotherUrl"
                            If Not Me.Validate_Url(Me.txtUrlTitle.Text.Trim(), Me.txtUrlLink.Text.Trim()) Then
                                Exit Sub
                            Else
                                ' Links follow the same rule: a partial pair fails validation, and
                                ' two empty fields write nothing.
                                If Me.txtUrlTitle.Text.Trim() <> "" Or Me.txtUrlLink.Text.Trim() <> "" Then
                                    cmdInsert.Parameters.Clear()
                                    cmdInsert.CommandText = "insert into event_urls(event_id, url_title, url_link) VALUES (" & eid & ", @url_title , @url_link ) "
                                    cmdInsert.Parameters.AddWithValue("@url_title", Me.txtUrlTitle.Text.Trim())
                                    cmdInsert.Parameters.AddWithValue("@url_link", Me.txtUrlLink.Text.Trim())
                                    cmdInsert.ExecuteNonQuery()
                                End If
                            End If
                    End Select

                    Select Case DirectCast(sender, Button).ID
                        Case "btnSaveEventDetail", "btnAnotherSpLogo"

                            ' SponsorLogo builds a new command on the same connection with no
                            ' transaction of its own, so sqltran is attached before the command
                            ' runs.
                            If fuSponsorsLogo.HasFile Then
                                cmdInsert = SponsorLogo(eid)
                                cmdInsert.Transaction = sqltran
                                cmdInsert.ExecuteNonQuery()
                            End If

                    End Select

                    Select Case DirectCast(sender, Button).ID
                        Case "btnSaveEventDetail", "btnAnotherEventLogo"

                            ' Event logos follow the same pattern as sponsor logos, with EventLogo
                            ' building the command.
                            If fuEventsLogo.HasFile Then
                                cmdInsert = EventLogo(eid)
                                cmdInsert.Transaction = sqltran
                                cmdInsert.ExecuteNonQuery()
                            End If
                    End Select

                    sqltran.Commit()
                    ' hdnSubSave is Y only while an add-another handler is calling in. Keeping the
                    ' id once the master row is committed lets later add-another clicks insert
                    ' child rows for this event instead of creating another master row.
                    If hdnSubSave.Value = "Y" Then
                        hdnSubSaveId.Value = eid
                    End If
                    ' When the full save created the master row, there is no id to keep, so the
                    ' page goes back to the event list. Response.Redirect with False does not end
                    ' the request here, so Finally still closes the connection.
                    If hdnSubSaveId.Value = "" Then
                        lblMessage.Text = "Event details saved... "
                        hdnSubSaveId.Value = ""
                        Response.Redirect("Event.aspx", False)
                    Else
                        ' After one or more add-another clicks, the final save (hdnSubSave N)
                        ' clears the kept id and leaves the page. An add-another call (Y) stays on
                        ' the page so the user can keep adding rows.
                        If hdnSubSaveId.Value <> "" And hdnSubSave.Value = "N" Then
                            lblMessage.Text = "Event details saved... "
                            hdnSubSaveId.Value = ""
                            Response.Redirect("Event.aspx", False)
                        End If
                    End If

                Catch ex As Exception
                    ' Any database error undoes the master row and every child row written in this
                    ' call, and the error text is shown.
                    sqltran.Rollback()
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try

            Else
                Exit Sub
            End If

        ElseIf btnSaveEventDetail.CommandName = "Update" Then 'Event detail being updated!

            ' In the Update path, the event in hdnUpdateEventId is rewritten. Every row already
            ' shown in the date, contact and link grids is saved from its edited controls, and any
            ' new entries are inserted, all in one transaction.
            If Me.Validate_Form() = True Then

                Dim cmdInsert As New SqlCommand()
                Conn.Open()
                cmdInsert.Connection = Conn

                Dim sqltran As SqlTransaction
                sqltran = Conn.BeginTransaction

                cmdInsert.Transaction = sqltran

                ' eid comes from the hidden field that Bind_For_Edit set.
                Dim eid As Integer = hdnUpdateEventId.Value

                Try

                    cmdInsert.Parameters.Clear()
                    cmdInsert.CommandText = "UPDATE event_master SET event_title=@event_title," & "event_category =@event_category, short_description=@short_description ," & "long_description =@long_description, status = '" & activestatus & "'," & "iscoming_soon = '" & coming_soon & "',is_everyday='" & eve_day & "'," & "on_sundays='" & sun_day & "', on_mondays='" & mon_day & "'," & "on_tuesdays='" & tue_day & "', on_wednesdays='" & wed_day & "'," & "on_thursdays='" & thurs_day & "', on_fridays='" & fri_day & "', " & "on_saturdays='" & sat_day & "', timing=@timing," & "created_by=@created_by ,dt_range_status='" & daterng_status & "' " & "WHERE event_id=" & eid & " "
                    cmdInsert.Parameters.AddWithValue("@event_title", Me.txtEventTitle.Text.Trim())
                    cmdInsert.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                    cmdInsert.Parameters.AddWithValue("@short_description", Me.txtShortDescription.Text.Trim())
                    cmdInsert.Parameters.AddWithValue("@long_description", Me.txtLongDescription.Text.Trim())
                    cmdInsert.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                    cmdInsert.Parameters.AddWithValue("@created_by", Session("user_id"))
                    cmdInsert.ExecuteNonQuery()

                    ' Each date-range row carries its own six lists and a label holding its id. A
                    ' row left on any placeholder stops the whole update, and the exit skips
                    ' Commit, so the master update above is rolled back when the connection
                    ' closes.
                    For Each Gr As GridViewRow In grdAnotherDateRange.Rows
                        Dim DateRngId As Integer = CType(CType(Gr.FindControl("lblDateRangeId"), Label).Text.ToString(), Integer)
                        Dim cboSMonth As DropDownList = CType(Gr.FindControl("cboStartMonth"), DropDownList)
                        Dim cboSDay As DropDownList = CType(Gr.FindControl("cboStartDay"), DropDownList)
                        Dim cboSYear As DropDownList = CType(Gr.FindControl("cboStartYear"), DropDownList)
                        Dim cboEMonth As DropDownList = CType(Gr.FindControl("cboEndMonth"), DropDownList)
                        Dim cboEDay As DropDownList = CType(Gr.FindControl("cboEndDay"), DropDownList)
                        Dim cboEYear As DropDownList = CType(Gr.FindControl("cboEndYear"), DropDownList)

                        If cboSMonth.SelectedValue = "Month" Or cboSDay.SelectedValue = "Day" Or cboSYear.SelectedValue = "Year" Or cboEMonth.SelectedValue = "Month" Or cboEDay.SelectedValue = "Day" Or cboEYear.SelectedValue = "Year" Then
                            If lblMessage.Text <> "" Then
                                lblMessage.Text = lblMessage.Text + "<BR>" & "* Please enter a valid date range!"
                            Else
                                lblMessage.Text = "* Please enter a valid date range!"
                            End If
                            cboSMonth.Focus()
                            Exit Sub
                        Else
                            Dim SDate As DateTime
                            Dim EDate As DateTime

                            If cboSMonth.SelectedValue <> "Month" Or cboSDay.SelectedValue <> "Day" Or cboSYear.SelectedValue <> "Year" Or cboEMonth.SelectedValue <> "Month" Or cboEDay.SelectedValue <> "Day" Or cboEYear.SelectedValue <> "Year" Then
                                Try
                                    ' The three selected values are joined with hyphens and parsed
                                    ' by CDate under the current culture. A string it cannot read
                                    ' lands in the Catch and stops the update. A start after the
                                    ' end, such as 10 June against 2 June, also stops it.
                                    Dim startd As String = cboSMonth.SelectedValue & "-" & cboSDay.SelectedValue & "-" & cboSYear.SelectedValue
                                    Dim endd As String = cboEMonth.SelectedValue & "-" & cboEDay.SelectedValue & "-" & cboEYear.SelectedValue

                                    SDate = CDate("" & startd & "")
                                    EDate = CDate("" & endd & "")
                                    If SDate > EDate Then
                                        If lblMessage.Text <> "" Then
                                            lblMessage.Text = lblMessage.Text + "<BR>" & "* Start date should not be greater than end date!"
                                        Else
                                            lblMessage.Text = "* Start date should not be greater than end date!"
                                        End If
                                        cboSMonth.Focus()
                                        Exit Sub
                                    End If
                                Catch ex As Exception
                                    lblMessage.Text = "* Please enter a valid date range!"
                                    cboSMonth.Focus()
                                    Exit Sub
                                End Try
                            End If
                            ' The row is matched by its own date_range_id, not by event.
                            cmdInsert.CommandText = "UPDATE event_daterange SET start_date ='" & SDate & " ',end_date='" & EDate & "' WHERE date_range_id=" & DateRngId & " "
                            cmdInsert.ExecuteNonQuery()
                        End If
                    Next

                    ' Existing contacts are validated with the same rules as a new entry, and each
                    ' one is rewritten by contact_id.
                    For Each Gr As GridViewRow In grdContact.Rows
                        Dim CId As Integer = CType(CType(Gr.FindControl("lblcontactid"), Label).Text.ToString(), Integer)
                        Dim Cname As String = CType(Gr.FindControl("txtCntName"), TextBox).Text.ToString()
                        Dim Cemail As String = CType(Gr.FindControl("txtContEmail"), TextBox).Text.ToString()
                        Dim CPhone As String = CType(Gr.FindControl("txtContPhone"), TextBox).Text.ToString()

                        If Not Me.Validate_Contact(Cname, Cemail, CPhone) Then
                            Exit Sub
                        Else
                            cmdInsert.Parameters.Clear()
                            cmdInsert.CommandText = "update event_contacts set contact_name= @contact_name,  contact_emailid=@contact_emailid, contact_phoneno=@contact_phoneno   where contact_id='" & CId & "'"
                            cmdInsert.Parameters.AddWithValue("@contact_name", Cname.Trim())
                            cmdInsert.Parameters.AddWithValue("@contact_emailid", Cemail.Trim())
                            cmdInsert.Parameters.AddWithValue("@contact_phoneno", CPhone)
                            cmdInsert.ExecuteNonQuery()
                        End If
                    Next

                    ' Existing links are validated and rewritten by url_id in the same way.
                    For Each Gr As GridViewRow In grdUrl.Rows
                        Dim NewUrlId As Integer = CType(CType(Gr.FindControl("lblNewUrlId"), Label).Text.ToString(), Integer)
                        Dim txtNewUrlTitle As TextBox = CType(Gr.FindControl("txtNewUrlTitle"), TextBox)
                        Dim txtNewUrlLink As TextBox = CType(Gr.FindControl("txtNewUrlLink"), TextBox)

                        If Not Me.Validate_Url(txtNewUrlTitle.Text.Trim(), txtNewUrlLink.Text.Trim()) Then
                            Exit Sub
                        Else
                            cmdInsert.Parameters.Clear()
                            cmdInsert.CommandText = "update event_urls set url_title= @url_title,  url_link=@url_link   where url_id=" & NewUrlId & ""
                            cmdInsert.Parameters.AddWithValue("@url_title", txtNewUrlTitle.Text.Trim())
                            cmdInsert.Parameters.AddWithValue("@url_link", txtNewUrlLink.Text.Trim())
                            cmdInsert.ExecuteNonQuery()
                        End If
                    Next

                    ' The new-entry fields below the grids are handled as in the Save path. Each
                    ' child kind is inserted only when filled in, and only after its validator
                    ' passes.
                    If Me.txtContactName.Text.Trim() <> "" Or Me.txtContactEmail.Text.Trim() <> "" Or Me.txtContactPhoneNo.Text.Trim() <> "" Then
                        If Not Me.Validate_Contact(Me.txtContactName.Text.Trim(), Me.txtContactEmail.Text.Trim(), Me.txtContactPhoneNo.Text.Trim()) Then
                            Exit Sub
                        Else
                            cmdInsert.Parameters.Clear()
                            cmdInsert.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (" & eid & ", @contact_name , @contact_emailid , @contact_phoneno) "
                            cmdInsert.Parameters.AddWithValue("@contact_name", Me.txtContactName.Text.Trim())
                            cmdInsert.Parameters.AddWithValue("@contact_emailid", Me.txtContactEmail.Text.Trim())
                            cmdInsert.Parameters.AddWithValue("@contact_phoneno", Me.txtContactPhoneNo.Text.Trim())
                            cmdInsert.ExecuteNonQuery()
                        End If
                    End If

                    ' Here Validate_Date accepts untouched lists when the event already has date
                    ' ranges in the grid. With an empty grid, it requires a range.
                    If Not Me.Validate_Date() Then
                        Exit Sub
                    Else
                        If Me.cboStartMonth.SelectedValue <> "Month" Or Me.cboStartDay.SelectedValue <> "Day" Or Me.cboStartYear.SelectedValue <> "Year" Or Me.cboEndMonth.SelectedValue <> "Month" Or Me.cboEndDay.SelectedValue <> "Day" Or Me.cboEndYear.SelectedValue <> "Year" Then
                            cmdInsert.CommandText = "insert into event_daterange(event_id, start_date, end_date) VALUES (" & eid & ", '" & StartDate & " ' , '" & EndDate & " ') "
                            cmdInsert.ExecuteNonQuery()
                        End If

                    End If

                    If Not Me.Validate_Url(Me.txtUrlTitle.Text.Trim(), Me.txtUrlLink.Text.Trim()) Then
                        Exit Sub
                    Else
                        If Me.txtUrlTitle.Text.Trim() <> "" Or Me.txtUrlLink.Text.Trim() <> "" Then
                            cmdInsert.Parameters.Clear()
                            cmdInsert.CommandText = "insert into event_urls(event_id, url_title, url_link) VALUES (" & eid & ", @url_title , @url_link ) "
                            cmdInsert.Parameters.AddWithValue("@url_title", Me.txtUrlTitle.Text.Trim())
                            cmdInsert.Parameters.AddWithValue("@url_link", Me.txtUrlLink.Text.Trim())
                            cmdInsert.ExecuteNonQuery()
                        End If
                    End If

                    If fuSponsorsLogo.HasFile Then
                        cmdInsert = SponsorLogo(eid)
                        cmdInsert.Transaction = sqltran
                        cmdInsert.ExecuteNonQuery()
                    End If

                    If fuEventsLogo.HasFile Then
                        cmdInsert = EventLogo(eid)
                        cmdInsert.Transaction = sqltran
                        cmdInsert.ExecuteNonQuery()
                    End If

                    ' Check_Coming_Soon runs after Commit so that it sees the saved ranges. It
                    ' finds the connection open and closes it in its own Finally.
                    sqltran.Commit()
                    Check_Coming_Soon()

                    lblMessage.Text = "Event details updated... "
                    Response.Redirect("Event.aspx", False)
                Catch ex As Exception
                    sqltran.Rollback()
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the new date-range lists and leaves the parsed values in StartDate and EndDate. If
    ''' any list has moved off its placeholder, all six must form valid dates, because a placeholder
    ''' word left in the string makes CDate fail. Leaving all six untouched is allowed only when
    ''' grdAnotherDateRange already has rows.
    ''' </summary>
    Protected Function Validate_Date() As Boolean
        ' Because the message starts empty, any text left after a failure comes from this method.
        lblMessage.Text = ""

        If Me.cboStartMonth.SelectedValue <> "Month" Or Me.cboStartDay.SelectedValue <> "Day" Or Me.cboStartYear.SelectedValue <> "Year" Or Me.cboEndMonth.SelectedValue <> "Month" Or Me.cboEndDay.SelectedValue <> "Day" Or Me.cboEndYear.SelectedValue <> "Year" Then
            Try
                StartDate = CDate("" & Me.cboStartMonth.SelectedValue & "-" & Me.cboStartDay.SelectedValue & "-" & Me.cboStartYear.SelectedValue & "")
                EndDate = CDate("" & Me.cboEndMonth.SelectedValue & "-" & Me.cboEndDay.SelectedValue & "-" & Me.cboEndYear.SelectedValue & "")
            Catch ex As Exception
                lblMessage.Text = "* Please enter a valid date range!"
                Me.cboStartMonth.Focus()
                Return False
            End Try
        End If

        ' An event with no ranges in the grid must get one here: with an empty grid, any
        ' placeholder fails.
        If Me.grdAnotherDateRange.Rows.Count <= 0 And (Me.cboStartMonth.SelectedValue = "Month" Or Me.cboStartDay.SelectedValue = "Day" Or Me.cboStartYear.SelectedValue = "Year" Or Me.cboEndMonth.SelectedValue = "Month" Or Me.cboEndDay.SelectedValue = "Day" Or Me.cboEndYear.SelectedValue = "Year") Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* Please enter a valid date range!"
            Else
                lblMessage.Text = "* Please enter a valid date range!"
            End If
            Me.cboStartMonth.Focus()
            Return False
        End If

        ' When all lists were untouched, both dates keep their default value and compare equal, so
        ' this test passes. A start of 5 March with an end of 1 March fails.
        If StartDate > EndDate Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* Start date should not be greater than end date!"
            Else
                lblMessage.Text = "* Start date should not be greater than end date!"
            End If
            Me.cboStartMonth.Focus()
            Return False
        Else
            If Me.grdAnotherDateRange.Rows.Count > 0 Then
                Return True
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Checks one title-and-link pair. A title without a link, or a link without a title, fails.
    ''' Both empty passes, and callers then insert nothing. A non-empty link must contain a match
    ''' for the http or https pattern; Regex.Match is not anchored, so text around a matching
    ''' address is accepted.
    ''' </summary>
    Protected Function Validate_Url(ByVal urlTitle, ByVal urlLink) As Boolean
        ' Because the message is cleared first, each failure branch below sets a fresh message.
        lblMessage.Text = ""

        If urlTitle <> "" And urlLink = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "Please enter an url link!"
            Else
                lblMessage.Text = "Please enter an url link!"
                Return False
            End If
        ElseIf urlTitle = "" And urlLink <> "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "Please enter a url title!"
            Else
                lblMessage.Text = "Please enter a url title!"
                Return False
            End If
        ElseIf urlLink <> "" Then

            Dim StrPattern As String = "(http|https)://([\w-]+\.)+[\w-]+(/[\w- ./?%&=]*)?"
            Dim urlMatch As Match = Regex.Match(urlLink, StrPattern, RegexOptions.IgnoreCase)

            If Not urlMatch.Success Then
                If lblMessage.Text <> "" Then
                    lblMessage.Text = lblMessage.Text + "<BR>" & "* You must provide a valid web address!"
                Else
                    lblMessage.Text = "* You must provide a valid web address!"
                End If
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks one contact, trying the branches in order. An email alone needs a name and phone; a
    ''' phone without a name fails; a name without a phone fails; with name and phone present, a
    ''' non-empty email must match the pattern. For example, a name and email with no phone fails at
    ''' the third branch, while a name and phone with no email passes. All three empty passes, and
    ''' callers insert nothing.
    ''' </summary>
    Protected Function Validate_Contact(ByVal name, ByVal email, ByVal phno) As Boolean
        lblMessage.Text = ""

        If email <> "" And name = "" And phno = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* You must provide a contact name and phone no!"
            Else
                lblMessage.Text = "* You must provide a contact name and phone no!"
            End If
            Return False
        ElseIf name = "" And phno <> "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* You must provide a contact name!"
            Else
                lblMessage.Text = "* You must provide a contact name!"
            End If
            Return False
        ElseIf name <> "" And phno = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* You must provide a contact phone no!"
            Else
                lblMessage.Text = "* You must provide a contact phone no!"
            End If
            Return False
        ElseIf email <> "" Then
            Dim StrPattern As String = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
            Dim emailMatch As Match = Regex.Match(email, StrPattern, RegexOptions.IgnoreCase)

            If Not emailMatch.Success Then
                If lblMessage.Text <> "" Then
                    lblMessage.Text = lblMessage.Text + "<BR>" & "* You must provide a valid email address!"
                Else
                    lblMessage.Text = "* You must provide a valid email address!"
                End If
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks the three required fields: title, a chosen category and a short description. Unlike
    ''' the other validators it does not clear lblMessage, so each failure is appended after a
    ''' &lt;BR&gt;, and callers clear the label beforehand. Focus is called for each failing field
    ''' and the last call wins, so the last failing field in this order gets the focus.
    ''' </summary>
    Protected Function Validate_Form()
        ''Check Compulsory condition
        Dim isValid As Boolean = True
        If txtEventTitle.Text = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* Please enter event title!"
            Else
                lblMessage.Text = "* Please enter event title!"
            End If
            txtEventTitle.Focus()
            isValid = False
        End If

        ' The placeholder's value equals its text, as Bind_Category_data inserted it.
        If cboCategory.SelectedValue = "Choose a Category" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* Please select a category!"
            Else
                lblMessage.Text = "* Please select a category!"
            End If
            cboCategory.Focus()
            isValid = False
        End If

        If txtShortDescription.Text = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text + "<BR>" & "* Please enter short description!"
            Else
                lblMessage.Text = "* Please enter short description!"
            End If
            txtShortDescription.Focus()
            isValid = False
        End If

        If Not isValid Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reloads the saved date ranges for the edited event or, failing that, the newly created one,
    ''' newest first. DATENAME gives each date part as text for the row templates. When the query
    ''' returns no rows, the grid is not rebound and keeps what it showed. lblMaxDateRange shows the
    ''' number the next range will get, for example 3 when two rows exist.
    ''' </summary>
    Protected Sub Bind_AddAnother_DateRange_to_Grid()
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim ds As New DataSet()
            Dim query As String
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                query = "SELECT date_range_id,DATENAME(month,start_date)as Start_Month,DATENAME(day,start_date)as Start_Day,DATENAME(year,start_date)as Start_Year, DATENAME(month,end_date)as End_Month,DATENAME(day,end_date)as End_Day,DATENAME(year,end_date)as End_Year FROM event_daterange WHERE event_id=@event_id ORDER BY date_range_id DESC"
                eventIdValue = hdnUpdateEventId.Value
            Else
                query = "SELECT date_range_id,DATENAME(month,start_date)as Start_Month,DATENAME(day,start_date)as Start_Day,DATENAME(year,start_date)as Start_Year, DATENAME(month,end_date)as End_Month,DATENAME(day,end_date)as End_Day,DATENAME(year,end_date)as End_Year FROM event_daterange WHERE event_id=@event_id ORDER BY date_range_id DESC"
                eventIdValue = hdnSubSaveId.Value
            End If
            Dim sda As New SqlDataAdapter(query, Conn)
            sda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Try
                sda.Fill(ds)
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            End Try

            If ds.Tables(0).Rows.Count > 0 Then
                grdAnotherDateRange.DataSource = ds
                grdAnotherDateRange.DataBind()
                Dim grv As GridViewRow
                For Each grv In grdAnotherDateRange.Rows
                    Dim lblSerialNo As Label
                    lblSerialNo = CType(grv.FindControl("lblDateRnjNo"), Label)
                    ' Rows are numbered from 1 down the grid, so the newest range is number 1.
                    lblSerialNo.Text = grv.RowIndex + 1
                Next
            End If
        End If
        lblMaxDateRange.Text = grdAnotherDateRange.Rows.Count + 1
    End Sub

    ''' <summary>
    ''' Adds one date range. In edit mode, the range is inserted straight into the edited event. For
    ''' a new event, the first click goes through btnSaveEventDetail_Click, which inserts the master
    ''' row and this range in one transaction and keeps the new id; later clicks insert into that
    ''' id.
    ''' </summary>
    Protected Sub btnAddAnotherDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAnotherDate.Click

        lblMessage.Text = ""
        If Validate_Form() = True Then
            ' Y tells the save handler to keep the new id and stay on this page. It is set back to
            ' N at the end.
            hdnSubSave.Value = "Y"

            If hdnUpdateEventId.Value <> "" And hdnSubSave.Value = "Y" Then
                Insert_DB_DateRange(hdnUpdateEventId.Value)
            Else
                If hdnSubSaveId.Value = "" Then
                    btnSaveEventDetail_Click(btnAddAnotherDate, e)
                Else
                    Insert_DB_DateRange(hdnSubSaveId.Value)
                End If
            End If

            ' The grid is reloaded on every route, so a saved range shows at once.
            Bind_AddAnother_DateRange_to_Grid()

            ' The lists are reset only when nothing reported a problem, so a failed entry stays on
            ' screen for correction.
            If lblMessage.Text = "" Then
                Me.cboStartMonth.SelectedValue = "Month"
                Me.cboStartDay.SelectedValue = "Day"
                Me.cboStartYear.SelectedValue = "Year"
                Me.cboEndMonth.SelectedValue = "Month"
                Me.cboEndDay.SelectedValue = "Day"
                Me.cboEndYear.SelectedValue = "Year"
            End If

            hdnSubSave.Value = "N"
        End If
    End Sub

    ''' <summary>
    ''' Inserts one date range for the given event, outside any transaction. Validate_Date fills
    ''' StartDate and EndDate, which the insert uses. With all lists untouched, nothing is inserted.
    ''' </summary>
    Protected Sub Insert_DB_DateRange(ByVal eventId As Integer)
        lblMessage.Text = ""

        If Conn.State <> ConnectionState.Open Then
            Conn.Open()
        End If

        If Not Me.Validate_Date() Then
            Conn.Close()
            Exit Sub
        Else
            If Me.cboStartMonth.SelectedValue <> "Month" Or Me.cboStartDay.SelectedValue <> "Day" Or Me.cboStartYear.SelectedValue <> "Year" Or Me.cboEndMonth.SelectedValue <> "Month" Or Me.cboEndDay.SelectedValue <> "Day" Or Me.cboEndYear.SelectedValue <> "Year" Then
                Dim CmdStr As String = "insert into event_daterange(event_id, start_date, end_date) VALUES (" & eventId & ", '" & StartDate & " ' , '" & EndDate & " ') "
                Dim objSqlCommand As New SqlCommand(CmdStr, Conn)
                Try
                    objSqlCommand.ExecuteNonQuery()
                Catch ex As Exception
                    lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                    Exit Sub
                Finally
                    Conn.Close()
                    objSqlCommand.CommandText = Nothing
                End Try
            End If
        End If
        ' Also closed when the lists were left untouched and nothing was inserted.
        Conn.Close()
    End Sub

    ''' <summary>
    ''' Adds one link with the same routing as btnAddAnotherDate_Click: a direct insert in edit mode
    ''' or once an id is kept, otherwise through the save handler, which creates the event first. It
    ''' does not run Validate_Form itself; Insert_DB_Url and the save handler do.
    ''' </summary>
    Protected Sub btnAnotherUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnotherUrl.Click
        lblMessage.Text = ""
        hdnSubSave.Value = "Y"

        If hdnUpdateEventId.Value <> "" And hdnSubSave.Value = "Y" Then
            Insert_DB_Url(hdnUpdateEventId.Value)
        Else
            If hdnSubSaveId.Value = "" Then
                btnSaveEventDetail_Click(btnAnotherUrl, e)
            Else
                Insert_DB_Url(hdnSubSaveId.Value)
            End If
        End If

        Bind_url_Data()

        ' The inputs are cleared only when no validator or database error left a message.
        If lblMessage.Text = "" Then
            Me.txtUrlTitle.Text = ""
            Me.txtUrlLink.Text = ""
        End If

        hdnSubSave.Value = "N"
    End Sub

    ''' <summary>
    ''' Inserts one link for the given event after the form and the link pass validation. A failed
    ''' check exits inside the Try, so Finally still closes the connection.
    ''' </summary>
    Protected Sub Insert_DB_Url(ByVal eventId As Integer)
        lblMessage.Text = ""

        If Validate_Form() = True Then
            Dim cmdInsert As New SqlCommand()
            If Conn.State <> ConnectionState.Open Then
                Conn.Open()
            End If
            cmdInsert.Connection = Conn
            Try
                If Not Me.Validate_Url(Me.txtUrlTitle.Text.Trim(), Me.txtUrlLink.Text.Trim()) Then
                    Exit Sub
                Else
                    If Me.txtUrlTitle.Text.Trim() <> "" Or Me.txtUrlLink.Text.Trim() <> "" Then
                        cmdInsert.CommandText = "insert into event_urls(event_id, url_title, url_link) VALUES (" & eventId & ", @url_title , @url_link ) "
                        cmdInsert.Parameters.AddWithValue("@url_title", Me.txtUrlTitle.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@url_link", Me.txtUrlLink.Text.Trim())
                        cmdInsert.ExecuteNonQuery()
                    End If
                End If
            Catch ex As Exception
                lblMessage.Text = ex.Message
                Exit Sub
            Finally
                Conn.Close()
                cmdInsert.CommandText = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reloads the saved links for the edited event or the newly created one, numbers the rows from
    ''' 1, and puts the next number in lblUrl. When there are no rows, the grid is not rebound.
    ''' </summary>
    Sub Bind_url_Data()
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim query As String
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                query = "select * from event_urls where event_id=@event_id"
                eventIdValue = hdnUpdateEventId.Value
            Else
                query = "select * from event_urls where event_id=@event_id"
                eventIdValue = hdnSubSaveId.Value
            End If
            Dim sda As New SqlDataAdapter(query, Conn)
            sda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim ds As New DataSet()
            sda.Fill(ds)

            If ds.Tables(0).Rows.Count > 0 Then
                grdUrl.DataSource = ds
                grdUrl.DataBind()
                Dim grv As GridViewRow
                For Each grv In grdUrl.Rows
                    Dim lblUrlNo As Label
                    lblUrlNo = CType(grv.FindControl("lblNewUrl"), Label)
                    lblUrlNo.Text = grv.RowIndex + 1
                Next
            End If
        End If

        lblUrl.Text = grdUrl.Rows.Count + 1
    End Sub

    ''' <summary>
    ''' Adds one contact with the same routing as the other add-another buttons. Insert_DB_Contact
    ''' runs Validate_Form and Validate_Contact before inserting.
    ''' </summary>
    Protected Sub btnAddAnotherContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAnotherContact.Click
        lblMessage.Text = ""
        hdnSubSave.Value = "Y"
        If hdnUpdateEventId.Value <> "" And hdnSubSave.Value = "Y" Then
            Insert_DB_Contact(hdnUpdateEventId.Value)
        Else
            If hdnSubSaveId.Value = "" Then
                btnSaveEventDetail_Click(btnAddAnotherContact, e)
            Else
                Insert_DB_Contact(hdnSubSaveId.Value)
            End If
        End If

        Bind_Contact_Data()

        If lblMessage.Text = "" Then
            Me.txtContactName.Text = ""
            Me.txtContactEmail.Text = ""
            Me.txtContactPhoneNo.Text = ""
        End If

        hdnSubSave.Value = "N"
    End Sub

    ''' <summary>
    ''' Inserts one contact for the given event, outside any transaction. An entry with all three
    ''' fields empty passes validation and is skipped.
    ''' </summary>
    Protected Sub Insert_DB_Contact(ByVal eventId As Integer)
        lblMessage.Text = ""

        If Validate_Form() = True Then
            Dim cmdInsert As New SqlCommand()
            If Conn.State <> ConnectionState.Open Then
                Conn.Open()
            End If
            cmdInsert.Connection = Conn
            Try
                If Not Me.Validate_Contact(Me.txtContactName.Text.Trim(), Me.txtContactEmail.Text.Trim(), Me.txtContactPhoneNo.Text.Trim()) Then
                    Exit Sub
                Else
                    If Me.txtContactName.Text.Trim() <> "" Or Me.txtContactEmail.Text.Trim() <> "" Or Me.txtContactPhoneNo.Text.Trim() <> "" Then
                        cmdInsert.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (" & eventId & ", @contact_name , @contact_emailid , @contact_phoneno) "
                        cmdInsert.Parameters.AddWithValue("@contact_name", Me.txtContactName.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@contact_emailid", Me.txtContactEmail.Text.Trim())
                        cmdInsert.Parameters.AddWithValue("@contact_phoneno", Me.txtContactPhoneNo.Text.Trim())
                        cmdInsert.ExecuteNonQuery()
                    End If
                End If
            Catch ex As Exception
                lblMessage.Text = ex.Message
                Exit Sub
            Finally
                Conn.Close()
                cmdInsert.CommandText = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reloads the saved contacts the same way as the link grid and puts the next contact number in
    ''' lblContNo. On a first visit to a new event both hidden ids are empty, so only the number is
    ''' set, to 1 for an empty grid.
    ''' </summary>
    Sub Bind_Contact_Data()

        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim query As String
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                query = "select * from event_contacts where event_id=@event_id"
                eventIdValue = hdnUpdateEventId.Value
            Else
                query = "select * from event_contacts where event_id=@event_id"
                eventIdValue = hdnSubSaveId.Value
            End If
            Dim sda As New SqlDataAdapter(query, Conn)
            sda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim ds As New DataSet()
            sda.Fill(ds)

            If ds.Tables(0).Rows.Count > 0 Then
                grdContact.DataSource = ds
                grdContact.DataBind()
                Dim grv As GridViewRow
                For Each grv In grdContact.Rows
                    Dim lblContactNo As Label
                    lblContactNo = CType(grv.FindControl("lblContactNo"), Label)
                    lblContactNo.Text = grv.RowIndex + 1
                Next
            End If
        End If

        lblContNo.Text = grdContact.Rows.Count + 1
    End Sub

    ''' <summary>
    ''' Adds one sponsor logo. A file must be chosen before anything else is checked; the rest
    ''' follows the routing of the other add-another buttons.
    ''' </summary>
    Protected Sub btnAnotherSpLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnotherSpLogo.Click
        lblMessage.Text = ""
        If fuSponsorsLogo.HasFile Then
            If Validate_Form() = True Then
                hdnSubSave.Value = "Y"

                If hdnUpdateEventId.Value <> "" And hdnSubSave.Value = "Y" Then
                    Insert_DB_Upload_Sponsor_Logo(hdnUpdateEventId.Value)
                Else
                    If hdnSubSaveId.Value = "" Then
                        btnSaveEventDetail_Click(btnAnotherSpLogo, e)
                    Else
                        Insert_DB_Upload_Sponsor_Logo(hdnSubSaveId.Value)
                    End If
                End If

                ' The list is rebound after either route, so a saved logo shows at once.
                Bind_For_DisplaySponsorLogo()
                hdnSubSave.Value = "N"
            End If
        Else
            lblMessage.Text = "* Please Browse a File!"
            fuSponsorsLogo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs the insert built by SponsorLogo. The command created at the top is replaced by
    ''' SponsorLogo's, which is already bound to Conn. SponsorLogo returns Nothing when no file was
    ''' posted, which is why btnAnotherSpLogo_Click checks HasFile before calling.
    ''' </summary>
    Protected Sub Insert_DB_Upload_Sponsor_Logo(ByVal eventId As Integer)
        Dim cmd As New SqlCommand()

        Conn.Open()
        cmd.Connection = Conn

        Try
            cmd = SponsorLogo(eventId)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
            cmd.CommandText = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the posted file into a byte array sized from ContentLength and returns an insert
    ''' command for it on the shared connection, with the bytes passed as a parameter. It does not
    ''' run the command; callers attach a pending transaction if there is one and execute it. With
    ''' no file, it sets the browse message and returns Nothing.
    ''' </summary>
    Public Function SponsorLogo(ByVal eventId As Integer) As SqlCommand
        lblMessage.Text = ""

        Dim FileByteArray As Byte() = Nothing
        If fuSponsorsLogo.HasFile AndAlso fuSponsorsLogo.PostedFile IsNot Nothing Then
            Dim NewFile As HttpPostedFile = Me.fuSponsorsLogo.PostedFile
            FileByteArray = New Byte(NewFile.ContentLength - 1) {}
            NewFile.InputStream.Read(FileByteArray, 0, NewFile.ContentLength)
            Dim strQuery As String = "INSERT INTO event_sponsors_logo(event_id,sponsor_graphics) VALUES(" & eventId & ", @eimg)"

            Dim cmd As New SqlCommand(strQuery, Conn)
            cmd.Parameters.AddWithValue("@eimg", FileByteArray)
            Return cmd
        Else
            lblMessage.Text = "* Please Browse a File!"
            fuSponsorsLogo.Focus()
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Binds the sponsor logos of the edited or newly created event. Unlike the grids, the list is
    ''' bound even to an empty table, so it empties after the last logo is deleted.
    ''' </summary>
    Protected Sub Bind_For_DisplaySponsorLogo()

        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then

            Dim query As String
            Dim eventIdValue As String

            If hdnUpdateEventId.Value <> "" Then
                query = "SELECT * FROM event_sponsors_logo WHERE event_id=@event_id"
                eventIdValue = hdnUpdateEventId.Value.Trim()
            Else
                query = "SELECT * FROM event_sponsors_logo WHERE event_id=@event_id"
                eventIdValue = hdnSubSaveId.Value.Trim()
            End If
            Dim sda As New SqlDataAdapter(query, Conn)
            sda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim dt As New DataTable()
            sda.Fill(dt)
            dlSpnLogo.DataSource = dt
            dlSpnLogo.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Deletes one sponsor logo straight away and outside any transaction, finding it by the row id
    ''' in the command argument, then rebinds the list. CType throws when the argument is not a
    ''' number.
    ''' </summary>
    Protected Sub DeleteImg(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim imageId As Integer = CType(e.CommandArgument, Integer)

        Dim cmdDelete As New SqlCommand()
        Conn.Open()
        cmdDelete.Connection = Conn

        Try
            cmdDelete.CommandText = "DELETE FROM event_sponsors_logo " & "WHERE sponsors_id= " & imageId & " "
            cmdDelete.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
        End Try

        Bind_For_DisplaySponsorLogo()

    End Sub


    ''' <summary>
    ''' Adds one event logo, mirroring btnAnotherSpLogo_Click with the event logo upload control and
    ''' tables.
    ''' </summary>
    Protected Sub btnAnotherEventLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnotherEventLogo.Click
        lblMessage.Text = ""
        If fuEventsLogo.HasFile Then
            If Validate_Form() = True Then
                hdnSubSave.Value = "Y"

                If hdnUpdateEventId.Value <> "" And hdnSubSave.Value = "Y" Then
                    Insert_DB_Upload_Event_Logo(hdnUpdateEventId.Value)
                Else
                    If hdnSubSaveId.Value = "" Then
                        btnSaveEventDetail_Click(btnAnotherEventLogo, e)
                    Else
                        Insert_DB_Upload_Event_Logo(hdnSubSaveId.Value)
                    End If
                End If

                Bind_For_DisplayEventsLogo()
                hdnSubSave.Value = "N"
            End If
        Else
            lblMessage.Text = "* Please Browse a File!"
            fuEventsLogo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs the command built by EventLogo, as Insert_DB_Upload_Sponsor_Logo does for sponsor
    ''' logos.
    ''' </summary>
    Protected Sub Insert_DB_Upload_Event_Logo(ByVal eventId As Integer)
        Dim cmd As New SqlCommand()

        Conn.Open()
        cmd.Connection = Conn

        Try
            cmd = EventLogo(eventId)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
            cmd.CommandText = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the event_logo insert from the posted file the same way SponsorLogo does, and returns
    ''' Nothing with a message when no file was posted.
    ''' </summary>
    Public Function EventLogo(ByVal eventId As Integer) As SqlCommand
        lblMessage.Text = ""
        Dim FileByteArray As Byte() = Nothing
        If fuEventsLogo.HasFile AndAlso fuEventsLogo.PostedFile IsNot Nothing Then
            Dim NewFile As HttpPostedFile = Me.fuEventsLogo.PostedFile
            FileByteArray = New Byte(NewFile.ContentLength - 1) {}
            NewFile.InputStream.Read(FileByteArray, 0, NewFile.ContentLength)
            Dim strQuery As String = "INSERT INTO event_logo(event_id,event_graphics) VALUES(" & eventId & ", @eimg)"

            Dim cmd As New SqlCommand(strQuery, Conn)
            cmd.Parameters.AddWithValue("@eimg", FileByteArray)
            Return cmd
        Else
            lblMessage.Text = "* Please Browse a File!"
            fuEventsLogo.Focus()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Binds the event logos the same way as Bind_For_DisplaySponsorLogo, including binding an
    ''' empty table.
    ''' </summary>
    Protected Sub Bind_For_DisplayEventsLogo()

        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim query As String
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                query = "SELECT * FROM event_logo WHERE event_id=@event_id"
                eventIdValue = hdnUpdateEventId.Value.Trim()
            Else
                query = "SELECT * FROM event_logo WHERE event_id=@event_id"
                eventIdValue = hdnSubSaveId.Value.Trim()
            End If
            Dim sda As New SqlDataAdapter(query, Conn)
            sda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim dt As New DataTable()
            sda.Fill(dt)
            dlEventLogo.DataSource = dt
            dlEventLogo.DataBind()
        End If

    End Sub

    Protected Sub lbtnDelImg_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Deletes one event logo by the event_logo_id in the command argument, outside any
    ''' transaction, then rebinds the list.
    ''' </summary>
    Protected Sub lbtnEvDelImg_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim imageId As Integer = CType(e.CommandArgument, Integer)
        Dim cmdDelete As New SqlCommand()
        Conn.Open()
        cmdDelete.Connection = Conn

        Try
            cmdDelete.CommandText = "DELETE FROM event_logo " & "WHERE event_logo_id= " & imageId & " "
            cmdDelete.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
        End Try

        Bind_For_DisplayEventsLogo()
    End Sub

    Protected Sub lbtnEvDelImg_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Ends the session and returns to the login page. On later requests, Page_Load finds no
    ''' user_id and sends the user back to login.
    ''' </summary>
    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub

End Class
