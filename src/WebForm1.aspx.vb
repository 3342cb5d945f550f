Imports System.Data.SqlClient
Imports System.IO
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class WebForm1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by every handler in a request. The handlers open and close it around their own
    ''' commands, and the adapter fills work the same way because Fill opens a closed connection and
    ''' closes it again afterwards.
    ''' </summary>
    Dim Conn As New SqlConnection
    Dim eventId As Integer

    ''' <summary>
    ''' Runs before any button handler. On first load it fills the category list. Whenever Session
    ''' EVENT_ID holds an id, it switches the page into Update mode and loads that event with its
    ''' contacts. The contact number label is recomputed on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Conn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        ' Opened here so the binds below share one connection; the Finally closes it even if a
        ' bind throws.
        Conn.Open()
        Try
            If Not IsPostBack Then

                ' Only on first load, since the list's items survive postbacks in view state.
                Bind_Category_data()

            End If

            ' Bind_For_Edit empties this entry, so the event is read from the database on one
            ' request only and later postbacks keep what the user typed. The button's CommandName
            ' and Text live in view state, so the page stays in Update mode after that request.
            If Session("EVENT_ID") <> "" Then
                btnSaveEventDetail.CommandName = "Update"
                btnSaveEventDetail.Text = "Update >"
                Bind_For_Edit()
                Bind_Contact_Data()
            End If
        Finally
            Conn.Close()
        End Try
        Dim i As Integer
        ' The blank row that stands in for no contacts has no cells and is not counted.
        i = grdContact.Rows.Cast(Of GridViewRow).Count(Function(r) r.Cells.Count > 0)
        ' Shows the number the next contact will get: two counted rows give 3, and the cell-less
        ' blank row alone gives 1. Page_Load runs before click handlers, so btnAddAnotherContact
        ' recounts after it adds a contact.
        lblContNo.Text = i + 1


    End Sub

    ''' <summary>
    ''' These navigation buttons only redirect; Response.Redirect ends the request, so nothing after
    ''' it runs.
    ''' </summary>
    Protected Sub btnEvent_Click(sender As Object, e As EventArgs) Handles btnEvent.Click

        Response.Redirect("Event.aspx")

    End Sub

    Protected Sub btnCategories_Click(sender As Object, e As EventArgs) Handles btnCategories.Click

        Response.Redirect("Category.aspx")

    End Sub

    Protected Sub btnClosedDates_Click(sender As Object, e As EventArgs) Handles btnClosedDates.Click

        Response.Redirect("ClosedDates.aspx")

    End Sub

    Protected Sub btnUsers_Click(sender As Object, e As EventArgs) Handles btnUsers.Click

        Response.Redirect("Users.aspx")

    End Sub

    ''' <summary>
    ''' Loads the logos stored for the event in hdnUpdateEventId into grdDispSponsorLogo. It runs
    ''' after Bind_For_Edit has closed Conn, so the adapter opens and closes the connection itself.
    ''' </summary>
    Protected Sub Bind_For_DisplaySponsorLogo()
        Dim str As String
        str = "SELECT * FROM event_sponsors_logo WHERE event_id=@event_id"

        Dim adp As New SqlDataAdapter(str, Conn)
        adp.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
        Dim dt As New DataTable
        adp.Fill(dt)
        grdDispSponsorLogo.DataSource = dt
        grdDispSponsorLogo.DataBind()


    End Sub
    ''' <summary>
    ''' Fills the form from the event_master row and the first event_daterange row for the id in
    ''' Session EVENT_ID. The id is copied to hdnUpdateEventId first because every later query and
    ''' the save handlers read it from there.
    ''' </summary>
    Protected Sub Bind_For_Edit()

        hdnUpdateEventId.Value = Session("EVENT_ID")
        Dim ds As New DataSet
        Dim str As String
        str = "select event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing from event_master where event_id=@event_id"
        Dim adp As New SqlDataAdapter(str, Conn)
        adp.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
        adp.Fill(ds)
        ' When no row matches the id, the fields are left as they were, and the date range is
        ' still read.
        If ds.Tables(0).Rows.Count > 0 Then
            txtEventTitle.Text = ds.Tables(0).Rows(0).Item("event_title")
            ' The stored category must be one of the values Bind_Category_data put in the list,
            ' which holds only active categories.
            cboCategory.SelectedValue = ds.Tables(0).Rows(0).Item("event_category")
            txtShortDescription.Text = ds.Tables(0).Rows(0).Item("short_description")
            txtLongDescription.Text = ds.Tables(0).Rows(0).Item("long_description")

            ' Each flag column drives one checkbox. The save handlers write these columns as the
            ' text CStr gives for a Boolean, "True" or "False".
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

            txtTimeofDay.Text = ds.Tables(0).Rows(0).Item("timing")

        End If

        Dim ds2 As New DataSet
        Dim str2 As String
        Dim enddate, startdate As DateTime
        ' Only the first returned row fills the date combos.
        str2 = "select date_range_id,event_id, start_date, end_date from event_daterange where event_id=@event_id"
        Dim adp2 As New SqlDataAdapter(str2, Conn)
        adp2.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
        adp2.Fill(ds2)
        If ds2.Tables(0).Rows.Count > 0 Then
            startdate = ds2.Tables(0).Rows(0).Item("start_date")
            enddate = ds2.Tables(0).Rows(0).Item("end_date")
            ' The combos are matched by plain numbers. A start of day 7 in month 3 selects the
            ' items whose values are "7" and "3", so those values must carry no leading zeros.
            cboStartDay.SelectedValue = startdate.Day
            cboStartMonth.SelectedValue = startdate.Month
            cboStartYear.SelectedValue = startdate.Year
            cboEndDay.SelectedValue = enddate.Day
            cboEndMonth.SelectedValue = enddate.Month
            cboEndYear.SelectedValue = enddate.Year

        End If

        ' Close on an already closed connection does nothing, so Page_Load's Finally closing it
        ' again has no effect.
        Conn.Close()


        Call Bind_For_DisplaySponsorLogo()

        ' Emptying the entry stops Page_Load from reloading the event on later postbacks, which
        ' would overwrite the user's edits.
        Session("EVENT_ID") = ""

    End Sub

    ''' <summary>
    ''' Fills cboCategory with active categories in display_order. The category text is shown, and
    ''' category_id is the value posted back.
    ''' </summary>
    Protected Sub Bind_Category_data()
        Dim ds As New DataSet
        Dim str As String = "select category_id,category_text FROM event_category where status='True' order by display_order"
        Dim adp As New SqlDataAdapter(str, Conn)
        adp.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            cboCategory.DataSource = ds
            cboCategory.DataTextField = "category_text"
            cboCategory.DataValueField = "category_id"
            cboCategory.DataBind()
            ' Inserting a plain string makes an item whose text and value are both the prompt. The
            ' save handler's "Choose a Category" check compares SelectedValue against that value.
            cboCategory.Items.Insert(0, "Choose a Category")
        Else
            ' With no categories, the list holds only this item.
            cboCategory.Items.Insert(0, "No Record Found")
        End If

    End Sub

    ''' <summary>
    ''' The button's CommandName picks the path. "Save" inserts a new event, or updates it once
    ''' hdnUpdateEventId holds its id. "Update" rewrites an event loaded by Bind_For_Edit, along
    ''' with its dates and contacts, and then leaves for Event.aspx. Each path stops at its first
    ''' failed check and shows a message in lbl_alert_message.
    ''' </summary>
    Protected Sub btnSaveEventDetail_Click(sender As Object, e As EventArgs) Handles btnSaveEventDetail.Click

        ' Checks run in order and only the first failure is shown; the date checks look for the
        ' combos' placeholder items.
        If btnSaveEventDetail.CommandName = "Save" Then
            If txtEventTitle.Text = "" Then
                lbl_alert_message.Text = "Please enter Event Title"
                Exit Sub
            ElseIf cboCategory.SelectedValue = "Choose a Category" Then
                lbl_alert_message.Text = "Please Select Category"
                Exit Sub

            ElseIf txtShortDescription.Text = "" Then
                lbl_alert_message.Text = "Please enter Short Description"
                Exit Sub

            ElseIf cboStartMonth.SelectedValue.Trim() = "Month" Or cboStartDay.SelectedValue.Trim() = "Day" Or cboStartYear.SelectedValue.Trim() = "Year" Then
                lbl_alert_message.Text = "Please Select Start Date"
                Exit Sub
            ElseIf cboEndMonth.SelectedValue.Trim() = "Month" Or cboEndDay.SelectedValue.Trim() = "Day" Or cboEndYear.SelectedValue.Trim() = "Year" Then
                lbl_alert_message.Text = "Please Select End Date"
                Exit Sub
            End If

            Dim active As Boolean
            Dim isComingSoon As Boolean
            Dim everyDayAt As Boolean
            Dim isSunday As Boolean
            Dim isMonday As Boolean
            Dim isTuesday As Boolean
            Dim isWednesday As Boolean
            Dim isThursday As Boolean
            Dim isFriday As Boolean
            Dim isSaturday As Boolean
            Dim EndDate As String
            Dim StartDate As String

            ' The checkbox states are copied into Booleans, which are then written through CStr as
            ' "True" or "False".
            If chkActive.Checked = True Then
                active = True
            Else
                active = False
            End If
            If chkComingSoon.Checked = True Then
                isComingSoon = True
            Else
                isComingSoon = False
            End If
            If chkActive.Checked = True Then
                active = True
            Else
                active = False
            End If
            If chkEveryDayAt.Checked = True Then
                everyDayAt = True
            Else
                everyDayAt = False
            End If
            If chkSunday.Checked = True Then
                isSunday = True
            Else
                isSunday = False
            End If
            If chkMonday.Checked = True Then
                isMonday = True
            Else
                isMonday = False
            End If
            If chkTuesday.Checked = True Then
                isTuesday = True
            Else
                isTuesday = False
            End If
            If chkWednesday.Checked = True Then
                isWednesday = True
            Else
                isWednesday = False
            End If
            If chkThursdays.Checked = True Then
                isThursday = True
            Else
                isThursday = False
            End If
            If chkFridays.Checked = True Then
                isFriday = True
            Else
                isFriday = False
            End If
            If chkSatardays.Checked = True Then
                isSaturday = True
            Else
                isSaturday = False
            End If
            ' Once the event is stored, a further Save updates it.
            If Not hdnUpdateEventId.Value = "" Then

                ' This update touches only event_master; the date range and contact stored by the
                ' first Save are left as they were.
                Dim cmdUpdateEvent As New SqlCommand
                Conn.Open()
                cmdUpdateEvent.Connection = Conn
                Dim tran As SqlTransaction = Conn.BeginTransaction()
                cmdUpdateEvent.Transaction = tran
                Try
                    cmdUpdateEvent.CommandText = "UPDATE event_master SET event_title=@event_title,event_category =@event_category, short_description=@short_description ,long_description =@long_description, status = @status,iscoming_soon = @iscoming_soon,is_everyday=@is_everyday,on_sundays=@on_sundays, on_mondays=@on_mondays,on_tuesdays=@on_tuesdays, on_wednesdays=@on_wednesdays,on_thursdays=@on_thursdays, on_fridays=@on_fridays, on_saturdays=@on_saturdays, timing=@timing,event_logo='Logo',created_by=1 WHERE event_id=@event_id "
                    cmdUpdateEvent.Parameters.AddWithValue("@event_title", txtEventTitle.Text.Trim())
                    cmdUpdateEvent.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                    cmdUpdateEvent.Parameters.AddWithValue("@short_description", txtShortDescription.Text.Trim())
                    cmdUpdateEvent.Parameters.AddWithValue("@long_description", txtLongDescription.Text.Trim())
                    cmdUpdateEvent.Parameters.AddWithValue("@status", CStr(active))
                    cmdUpdateEvent.Parameters.AddWithValue("@iscoming_soon", CStr(isComingSoon))
                    cmdUpdateEvent.Parameters.AddWithValue("@is_everyday", CStr(everyDayAt))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_sundays", CStr(isSunday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_mondays", CStr(isMonday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_tuesdays", CStr(isTuesday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_wednesdays", CStr(isWednesday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_thursdays", CStr(isThursday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_fridays", CStr(isFriday))
                    cmdUpdateEvent.Parameters.AddWithValue("@on_saturdays", CStr(isSaturday))
                    cmdUpdateEvent.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                    cmdUpdateEvent.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())

                    cmdUpdateEvent.ExecuteNonQuery()

                    tran.Commit()
                    lbl_alert_message.Text = "Event Details Updated... "
                Catch ex As Exception

                    tran.Rollback()

                    lbl_alert_message.Text = ex.Message
                    Exit Sub
                Finally

                    Conn.Close()
                End Try
            End If

            ' This test comes after the update block, so a fresh insert, which sets
            ' hdnUpdateEventId below, is not followed by an update in the same click.
            If hdnUpdateEventId.Value = "" Then
                ' Dates are sent as month-day-year text: month 3 and day 7 give "3-7-" followed by
                ' the chosen year.
                StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
                EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""

                Dim cmdSaveEventDetail As New SqlCommand
                Conn.Open()
                cmdSaveEventDetail.Connection = Conn
                ' Every insert below runs in tran2, so a failure in any of them also rolls back
                ' the event row.
                Dim tran2 As SqlTransaction = Conn.BeginTransaction()
                cmdSaveEventDetail.Transaction = tran2
                Try
                    cmdSaveEventDetail.CommandText = "insert into event_master(event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing,event_logo,created_by,created_on,del_status)  VALUES (@event_title, @event_category, @short_description, @long_description, @status, @iscoming_soon, @is_everyday,@on_sundays,@on_mondays,@on_tuesdays,@on_wednesdays,@on_thursdays,@on_fridays,@on_saturdays,@timing,'Logo',1,getdate(),'True'); select scope_identity()"
                    cmdSaveEventDetail.Parameters.AddWithValue("@event_title", txtEventTitle.Text.Trim())
                    cmdSaveEventDetail.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                    cmdSaveEventDetail.Parameters.AddWithValue("@short_description", txtShortDescription.Text.Trim())
                    cmdSaveEventDetail.Parameters.AddWithValue("@long_description", txtLongDescription.Text.Trim())
                    cmdSaveEventDetail.Parameters.AddWithValue("@status", CStr(active))
                    cmdSaveEventDetail.Parameters.AddWithValue("@iscoming_soon", CStr(isComingSoon))
                    cmdSaveEventDetail.Parameters.AddWithValue("@is_everyday", CStr(everyDayAt))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_sundays", CStr(isSunday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_mondays", CStr(isMonday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_tuesdays", CStr(isTuesday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_wednesdays", CStr(isWednesday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_thursdays", CStr(isThursday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_fridays", CStr(isFriday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@on_saturdays", CStr(isSaturday))
                    cmdSaveEventDetail.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())

                    ' The insert gives back the new row's identity.
                    Dim id As Integer = cmdSaveEventDetail.ExecuteScalar()

                    ' Clearing the parameters lets the same command, still in tran2, run the next
                    ' statement.
                    cmdSaveEventDetail.Parameters.Clear()
                    ' The new id is an Integer, so it is joined into the SQL text while the dates
                    ' go in as parameters.
                    cmdSaveEventDetail.CommandText = "insert into event_daterange(event_id, start_date, end_date) VALUES (" & id & ", @start_date, @end_date) "
                    cmdSaveEventDetail.Parameters.AddWithValue("@start_date", StartDate.Trim() & " ")
                    cmdSaveEventDetail.Parameters.AddWithValue("@end_date", EndDate.Trim() & " ")
                    cmdSaveEventDetail.ExecuteNonQuery()

                    ' A contact row is written when any one of the three fields is filled. Each
                    ' value is trimmed and then gets one trailing space.
                    If Not txtContactName.Text.Trim() = "" Or Not txtContactEmail.Text.Trim() = "" Or Not txtContactPhoneNo.Text.Trim() = "" Then
                        cmdSaveEventDetail.Parameters.Clear()
                        cmdSaveEventDetail.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (" & id & ", @contact_name, @contact_emailid, @contact_phoneno) "
                        cmdSaveEventDetail.Parameters.AddWithValue("@contact_name", txtContactName.Text.Trim() & " ")
                        cmdSaveEventDetail.Parameters.AddWithValue("@contact_emailid", txtContactEmail.Text.Trim() & " ")
                        cmdSaveEventDetail.Parameters.AddWithValue("@contact_phoneno", txtContactPhoneNo.Text.Trim() & " ")
                        cmdSaveEventDetail.ExecuteNonQuery()
                    End If
                    ' SponsorLogo returns a fresh command on Conn. It must be enlisted in tran2,
                    ' because SqlClient will not run a command without the pending transaction on
                    ' a connection that has one.
                    If Not fuSponsorsLogo.FileName = "" Then
                        cmdSaveEventDetail = SponsorLogo(id)
                        cmdSaveEventDetail.Transaction = tran2
                        cmdSaveEventDetail.ExecuteNonQuery()
                    End If

                    tran2.Commit()
                    ' Kept only once committed, so a failed save leaves the next one to insert.
                    hdnUpdateEventId.Value = id
                    lbl_alert_message.Text = "Event Details Saved... "
                Catch ex As Exception

                    ' Rollback removes the event, date, contact and logo rows together, and
                    ' hdnUpdateEventId stays empty.
                    tran2.Rollback()

                    lbl_alert_message.Text = ex.Message
                    Exit Sub
                Finally

                    Conn.Close()
                End Try
            End If
        End If
        ' Unlike Save, this path does not check the date combos; it checks only the title, the
        ' category and the short description.
        If btnSaveEventDetail.CommandName = "Update" Then
            If txtEventTitle.Text = "" Then
                lbl_alert_message.Text = "Please enter Event Title"
                Exit Sub
            ElseIf cboCategory.SelectedValue = "Choose a Category" Then
                lbl_alert_message.Text = "Please Select Category"
                Exit Sub

            ElseIf txtShortDescription.Text = "" Then
                lbl_alert_message.Text = "Please enter Short Description"
                Exit Sub
            End If

            Dim active As Boolean
            Dim isComingSoon As Boolean
            Dim everyDayAt As Boolean
            Dim isSunday As Boolean
            Dim isMonday As Boolean
            Dim isTuesday As Boolean
            Dim isWednesday As Boolean
            Dim isThursday As Boolean
            Dim isFriday As Boolean
            Dim isSaturday As Boolean
            Dim EndDate As String
            Dim StartDate As String

            If chkActive.Checked = True Then
                active = True
            Else
                active = False
            End If
            If chkComingSoon.Checked = True Then
                isComingSoon = True
            Else
                isComingSoon = False
            End If
            If chkActive.Checked = True Then
                active = True
            Else
                active = False
            End If
            If chkEveryDayAt.Checked = True Then
                everyDayAt = True
            Else
                everyDayAt = False
            End If
            If chkSunday.Checked = True Then
                isSunday = True
            Else
                isSunday = False
            End If
            If chkMonday.Checked = True Then
                isMonday = True
            Else
                isMonday = False
            End If
            If chkTuesday.Checked = True Then
                isTuesday = True
            Else
                isTuesday = False
            End If
            If chkWednesday.Checked = True Then
                isWednesday = True
            Else
                isWednesday = False
            End If
            If chkThursdays.Checked = True Then
                isThursday = True
            Else
                isThursday = False
            End If
            If chkFridays.Checked = True Then
                isFriday = True
            Else
                isFriday = False
            End If
            If chkSatardays.Checked = True Then
                isSaturday = True
            Else
                isSaturday = False
            End If


            ' Same month-day-year text as the insert path.
            StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
            EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""

            Dim cmdUpdateEvent As New SqlCommand
            Conn.Open()
            cmdUpdateEvent.Connection = Conn
            Dim tran As SqlTransaction = Conn.BeginTransaction()
            cmdUpdateEvent.Transaction = tran
            Try
                cmdUpdateEvent.CommandText = "UPDATE event_master SET event_title=@event_title,event_category =@event_category, short_description=@short_description ,long_description =@long_description, status = @status,iscoming_soon = @iscoming_soon,is_everyday=@is_everyday,on_sundays=@on_sundays, on_mondays=@on_mondays,on_tuesdays=@on_tuesdays, on_wednesdays=@on_wednesdays,on_thursdays=@on_thursdays, on_fridays=@on_fridays, on_saturdays=@on_saturdays, timing=@timing,event_logo='Logo',created_by=1 WHERE event_id=@event_id "
                cmdUpdateEvent.Parameters.AddWithValue("@event_title", txtEventTitle.Text.Trim())
                cmdUpdateEvent.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                cmdUpdateEvent.Parameters.AddWithValue("@short_description", txtShortDescription.Text.Trim())
                cmdUpdateEvent.Parameters.AddWithValue("@long_description", txtLongDescription.Text.Trim())
                cmdUpdateEvent.Parameters.AddWithValue("@status", CStr(active))
                cmdUpdateEvent.Parameters.AddWithValue("@iscoming_soon", CStr(isComingSoon))
                cmdUpdateEvent.Parameters.AddWithValue("@is_everyday", CStr(everyDayAt))
                cmdUpdateEvent.Parameters.AddWithValue("@on_sundays", CStr(isSunday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_mondays", CStr(isMonday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_tuesdays", CStr(isTuesday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_wednesdays", CStr(isWednesday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_thursdays", CStr(isThursday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_fridays", CStr(isFriday))
                cmdUpdateEvent.Parameters.AddWithValue("@on_saturdays", CStr(isSaturday))
                cmdUpdateEvent.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                cmdUpdateEvent.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())

                cmdUpdateEvent.ExecuteNonQuery()
                cmdUpdateEvent.Parameters.Clear()
                ' The WHERE matches on event_id, so every date row of the event gets this same
                ' range.
                cmdUpdateEvent.CommandText = "UPDATE event_daterange SET start_date =@start_date,end_date=@end_date WHERE event_id=@event_id "
                cmdUpdateEvent.Parameters.AddWithValue("@start_date", StartDate.Trim() & " ")
                cmdUpdateEvent.Parameters.AddWithValue("@end_date", EndDate.Trim())
                cmdUpdateEvent.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
                cmdUpdateEvent.ExecuteNonQuery()
                '------Update Contacts
                Dim id As String
                Dim cName As String
                Dim cPhone As String
                Dim cEmail As String
                ' Each grid row carries its contact_id in lblcontactid and the edited fields in
                ' its text boxes. Each row's values overwrite that contact inside the same
                ' transaction.
                For Each row As GridViewRow In grdContact.Rows

                    id = CType(row.FindControl("lblcontactid"), Label).Text.ToString
                    cName = CType(row.FindControl("txtCntName"), TextBox).Text.ToString
                    cEmail = CType(row.FindControl("txtContEmail"), TextBox).Text.ToString
                    cPhone = CType(row.FindControl("txtContPhone"), TextBox).Text.ToString

                    cmdUpdateEvent.Parameters.Clear()
                    cmdUpdateEvent.CommandText = "update event_contacts set contact_name= @contact_name,  contact_emailid=@contact_emailid, contact_phoneno=@contact_phoneno   where contact_id=@contact_id"
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_name", cName)
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_emailid", cEmail)
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_phoneno", cPhone)
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_id", id)
                    cmdUpdateEvent.ExecuteNonQuery()

                Next

                ' Commit comes only after the event, its dates and every contact are written. Any
                ' failure rolls them all back and keeps the page open with the error shown.
                tran.Commit()
                lbl_alert_message.Text = "Event Details Updated... "

            Catch ex As Exception

                tran.Rollback()

                lbl_alert_message.Text = ex.Message
                Exit Sub
            Finally

                Conn.Close()
            End Try
            ' Reached only after a commit, since failures leave through Exit Sub.
            Response.Redirect("Event.aspx")
        End If

    End Sub



    ''' <summary>
    ''' Builds, without running, an insert of the uploaded file's bytes as the event's sponsor
    ''' graphic. The returned command uses Conn and has no transaction; the caller sets one and
    ''' executes it.
    ''' </summary>
    Function SponsorLogo(ByVal eventId As Integer) As SqlCommand

        Dim cmd As SqlCommand
        Dim bytImg() As Byte = Nothing
        If fuSponsorsLogo.HasFile AndAlso Not (fuSponsorsLogo.PostedFile Is Nothing) Then
            Dim postedFile As HttpPostedFile = fuSponsorsLogo.PostedFile
            ' The array is sized to the upload, so a 2048-byte file gives indices 0 to 2047. One
            ' Read call is made for the whole length.
            bytImg = New Byte(postedFile.ContentLength - 1) {}
            postedFile.InputStream.Read(bytImg, 0, postedFile.ContentLength)

        End If
        Dim strSql As String
        strSql = "INSERT INTO event_sponsors_logo(event_id,sponsor_graphics) VALUES(" & eventId & ", @eimg)"
        cmd = New SqlCommand(strSql, Conn)

        cmd.Parameters.AddWithValue("@eimg", bytImg)

        Return cmd
    End Function

    ''' <summary>
    ''' Shows the contacts of the event in hdnUpdateEventId and then sets lblContNo. With no stored
    ''' event, the grid is left as it is and only the label is recomputed.
    ''' </summary>
    Public Sub Bind_Contact_Data()
        Dim count As Integer

        If hdnUpdateEventId.Value <> "" Then
            Dim str As String
            str = "select * from event_contacts where event_id=@event_id"
            Dim adp2 As New SqlDataAdapter(str, Conn)
            adp2.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value)
            Dim ds As New DataSet
            adp2.Fill(ds, "event_contacts")
            If ds.Tables(0).Rows.Count > 0 Then
                grdContact.DataSource = ds
                grdContact.DataBind()
            Else
                ' A grid bound to no rows shows no row, so one empty row is bound and its cells
                ' are removed. The row stays but has no cells, which is how the counts here and in
                ' Page_Load leave it out.
                ds.Tables(0).Rows.Add(ds.Tables(0).NewRow())
                grdContact.DataSource = ds
                grdContact.DataBind()

                grdContact.Rows(0).Cells.Clear()
            End If

        End If

        ' Three contacts give 4, and the blank row alone gives 1.
        count = grdContact.Rows.Cast(Of GridViewRow).Count(Function(r) r.Cells.Count > 0)
        lblContNo.Text = count + 1
    End Sub

    ''' <summary>
    ''' Adds the contact typed in the three fields. If the event is already stored, the contact is
    ''' inserted directly. Otherwise the save handler runs, which stores the event and this contact
    ''' together. The grid is then rebound.
    ''' </summary>
    Protected Sub btnAddAnotherContact_Click(sender As Object, e As EventArgs) Handles btnAddAnotherContact.Click
        ' The flag is set and tested right away, so the test below depends only on
        ' hdnUpdateEventId; it is reset to "N" at the end.
        hdnSubSave.Value = "Y"
        If Not hdnUpdateEventId.Value = "" And hdnSubSave.Value = "Y" Then
            Dim cmdUpdateEvent As New SqlCommand
            Conn.Open()
            cmdUpdateEvent.Connection = Conn
            Dim tran As SqlTransaction = Conn.BeginTransaction()
            cmdUpdateEvent.Transaction = tran
            Try
                ' Blank fields insert nothing, and the transaction is still committed.
                If Not txtContactName.Text.Trim() = "" Or Not txtContactEmail.Text.Trim() = "" Or Not txtContactPhoneNo.Text.Trim() = "" Then
                    cmdUpdateEvent.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (@event_id, @contact_name, @contact_emailid, @contact_phoneno) "
                    cmdUpdateEvent.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value)
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_name", txtContactName.Text.Trim() & " ")
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_emailid", txtContactEmail.Text.Trim() & " ")
                    cmdUpdateEvent.Parameters.AddWithValue("@contact_phoneno", txtContactPhoneNo.Text.Trim() & " ")
                    cmdUpdateEvent.ExecuteNonQuery()
                End If


                tran.Commit()

            Catch ex As Exception

                tran.Rollback()

                lbl_alert_message.Text = ex.Message
                Exit Sub
            Finally

                Conn.Close()
            End Try
        Else
            ' The handler is called directly. With CommandName "Save" and no stored event, it
            ' validates, inserts the event and the typed contact, and sets hdnUpdateEventId on
            ' success.
            btnSaveEventDetail_Click("", e)
        End If
        ' Rebinds on every path that reaches here, so the grid and lblContNo include the new
        ' contact.
        Bind_Contact_Data()
        ' The entry is kept when the save above stopped and stored no event.
        If hdnUpdateEventId.Value <> "" Then
            txtContactName.Text = ""
            txtContactEmail.Text = ""
            txtContactPhoneNo.Text = ""
        End If
        hdnSubSave.Value = "N"
    End Sub
End Class
