Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Configuration


Partial Public Class Sample
    Inherits System.Web.UI.Page
    Dim Conn As New SqlConnection
    Dim eventId As Integer
    
    ''' <summary>
    ''' Opens the shared connection before any binding so the Fill calls below reuse it. The Finally
    ''' closes it even when a bind throws, and closing a connection that Bind_For_Edit has already
    ''' closed does nothing.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Conn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        Conn.Open()
        Try
            ' Categories are loaded only on the first request. Bind_For_Edit needs them in the
            ' list before it can select the event's stored category.
            If Not IsPostBack Then
                Bind_Category_data()
            End If
            ' A session event id puts the page into edit mode: the save button's command becomes
            ' "Update", and the event, its contacts and its date ranges are loaded. A missing
            ' session entry compares equal to an empty string here. Bind_For_Edit empties the
            ' session value, so this runs once for each id handed in, and later postbacks find the
            ' event through hdnUpdateEventId.
            If Session("EVENT_ID") <> "" Then
                btnSaveEventDetail.CommandName = "Update"
                btnSaveEventDetail.Text = "Update >"
                Bind_For_Edit()
                Bind_Contact_Data()
                Bind_AddAnother_DateRange_to_Grid()
            End If
        Finally
            Conn.Close()
        End Try
    End Sub
    Protected Sub btnEvent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEvent.Click
        Response.Redirect("Event.aspx")
    End Sub
    Protected Sub btnCategories_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCategories.Click
        Response.Redirect("Category.aspx")
    End Sub
    Protected Sub btnClosedDates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClosedDates.Click
        Response.Redirect("ClosedDates.aspx")
    End Sub
    Protected Sub btnUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUsers.Click
        Response.Redirect("Users.aspx")
    End Sub
    ''' <summary>
    ''' Copies the session event id into hdnUpdateEventId, which every later postback reads to know
    ''' which event is being edited, then loads the single matching event_master row into the form.
    ''' Each bit column drives its checkbox; for example, status True checks chkActive and any other
    ''' value unchecks it. If no row matches, the form is left as it was, but the logo lists are
    ''' still bound and the session id is still cleared.
    ''' </summary>
    Protected Sub Bind_For_Edit()
        hdnUpdateEventId.Value = Session("EVENT_ID")
        Dim dsData As New DataSet
        Dim str As String = "select event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing from event_master where event_id=@event_id"
        Dim sqlAdp As New SqlDataAdapter(str, Conn)
        sqlAdp.SelectCommand.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
        sqlAdp.Fill(dsData)
        If dsData.Tables(0).Rows.Count > 0 Then
            txtEventTitle.Text = dsData.Tables(0).Rows(0)("event_title")
            ' Works only because Bind_Category_data has already filled the list, so the stored
            ' category id can be found and selected.
            cboCategory.SelectedValue = dsData.Tables(0).Rows(0)("event_category")
            txtShortDescription.Text = dsData.Tables(0).Rows(0)("short_description")
            txtLongDescription.Text = dsData.Tables(0).Rows(0)("long_description")
            If dsData.Tables(0).Rows(0)("status") = True Then
                chkActive.Checked = True
            Else
                chkActive.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("iscoming_soon") = True Then
                chkComingSoon.Checked = True
            Else
                chkComingSoon.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("is_everyday") = True Then
                chkEveryDayAt.Checked = True
            Else
                chkEveryDayAt.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_sundays") = True Then
                chkSunday.Checked = True
            Else
                chkSunday.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_mondays") = True Then
                chkMonday.Checked = True
            Else
                chkMonday.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_tuesdays") = True Then
                chkTuesday.Checked = True
            Else
                chkTuesday.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_wednesdays") = True Then
                chkWednesday.Checked = True
            Else
                chkWednesday.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_thursdays") = True Then
                chkThursdays.Checked = True
            Else
                chkThursdays.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_fridays") = True Then
                chkFridays.Checked = True
            Else
                chkFridays.Checked = False
            End If
            If dsData.Tables(0).Rows(0)("on_saturdays") = True Then
                chkSatardays.Checked = True
            Else
                chkSatardays.Checked = False
            End If
            txtTimeofDay.Text = dsData.Tables(0).Rows(0)("timing")
        End If
        ' Closes the shared connection early. The two logo binds that follow use Fill, which opens
        ' a closed connection for itself and closes it again.
        Conn.Close()
        Bind_For_DisplaySponsorLogo()
        Bind_For_DisplayEventsLogo()
        ' Clearing the session id stops Page_Load from reloading the stored event on the next
        ' postback. Load runs before click handlers, so a reload would overwrite the values the
        ' user just posted.
        Session("EVENT_ID") = ""
    End Sub

    ''' <summary>
    ''' Fills the category dropdown with active categories in display order, using category ids as
    ''' values. A placeholder item is then put at index 0, and its text doubles as its value, which
    ''' is what Validate_Form tests for. With no active categories the list holds only "No Record
    ''' Found".
    ''' </summary>
    Protected Sub Bind_Category_data()
        Dim dtCategType As New DataSet()
        Dim str As String = "select category_id,category_text FROM event_category where status='True' order by display_order"
        Dim sqlAdp As New SqlDataAdapter(str, Conn)
        sqlAdp.Fill(dtCategType)
        If dtCategType.Tables(0).Rows.Count > 0 Then
            cboCategory.DataSource = dtCategType
            cboCategory.DataTextField = "category_text"
            cboCategory.DataValueField = "category_id"
            cboCategory.DataBind()

            cboCategory.Items.Insert(0, "Choose a Category")
        Else
            cboCategory.Items.Insert(0, "No Record Found")
        End If

    End Sub

    '=========================Insert Event Details========================================

    Protected Sub btnSaveEventDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveEventDetail.Click
        '=== fOR insert General event info
        Dim EndDate As DateTime
        ' Saves the form in one of two modes chosen by the button's command name. "Save" writes
        ' event_master plus whichever child rows the calling button allows, all in one
        ' transaction. "Update" rewrites event_master and every row shown in the date-range and
        ' contact grids. The add-another handlers also call this method directly, passing their
        ' own button as sender, to create the event when the first child item is added.
        Dim StartDate As DateTime
        ' Clears earlier messages so Validate_Form's list of problems starts fresh.
        lblMessage.Text = ""

        Dim is_coming_soon As Boolean
        Dim eve_status As Boolean
        Dim is_everyday, is_sundays, is_mondays, is_tuesdays, is_wednesdays, is_thursdays, is_fridays, is_saturdays As Boolean
        If btnSaveEventDetail.CommandName = "Save" Then
            If Validate_Form() Then

                If chkActive.Checked = True Then
                    eve_status = True
                Else
                    eve_status = False
                End If
                If chkComingSoon.Checked = True Then
                    is_coming_soon = True
                Else
                    is_coming_soon = False
                End If
                If chkActive.Checked = True Then
                    eve_status = True      'EStatus
                Else
                    eve_status = False
                End If

                If chkEveryDayAt.Checked = True Then
                    is_everyday = True
                Else
                    is_everyday = False
                End If
                If chkSunday.Checked = True Then
                    is_sundays = True
                Else
                    is_sundays = False
                End If
                If chkMonday.Checked = True Then
                    is_mondays = True
                Else
                    is_mondays = False
                End If
                If chkTuesday.Checked = True Then
                    is_tuesdays = True
                Else
                    is_tuesdays = False
                End If
                If chkWednesday.Checked = True Then
                    is_wednesdays = True
                Else
                    is_wednesdays = False
                End If
                If chkThursdays.Checked = True Then
                    is_thursdays = True
                Else
                    is_thursdays = False
                End If
                If chkFridays.Checked = True Then
                    is_fridays = True
                Else
                    is_fridays = False
                End If
                If chkSatardays.Checked = True Then
                    is_saturdays = True
                Else
                    is_saturdays = False
                End If

                ' The dates are converted when any one of the six dropdowns is off its
                ' placeholder. If only some are chosen, the joined text still holds a word such as
                ' "Day" and the conversion fails, so the user sees the invalid-date message and
                ' nothing is saved. When all six stay on placeholders, StartDate and EndDate are
                ' never set and no range row is written.
                If cboStartMonth.SelectedValue <> "Month" Or cboStartDay.SelectedValue <> "Day" Or cboStartYear.SelectedValue <> "Year" Or cboEndMonth.SelectedValue <> "Month" Or cboEndDay.SelectedValue <> "Day" Or cboEndYear.SelectedValue <> "Year" Then
                    'start date
                    Try
                        ' The month, day and year values are joined as month-day-year text and
                        ' turned into a DateTime by Visual Basic's implicit string conversion,
                        ' which reads the text by the current culture. An impossible date throws
                        ' and lands in the Catch below.
                        StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
                        EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""
                    Catch ex As Exception
                        lblMessage.Text = "* Not a Valid Date!"
                        Exit Sub
                    End Try
                End If
                Dim eid As Integer
                Dim cmdComm As New SqlCommand
                ' Opens the connection and starts one transaction that every statement in this
                ' branch joins. The event row and its child rows are therefore committed or rolled
                ' back together.
                Conn.Open()
                cmdComm.Connection = Conn
                Dim trans As SqlTransaction
                trans = Conn.BeginTransaction
                cmdComm.Transaction = trans
                Try
                    ' Each statement gives back the event's id: the new row's identity, or the id of
                    ' the row that an add-another click stored, whose fields are updated instead.
                    If hdnSubSaveId.Value = "" Then

                        ' A new event gets fixed values for event_logo, created_by and del_status,
                        ' and the server's current time as created_on.
                        cmdComm.CommandText = "insert into event_master(event_title, event_category, short_description,long_description,status,iscoming_soon,is_everyday,on_sundays,on_mondays,on_tuesdays,on_wednesdays,on_thursdays,on_fridays, on_saturdays, timing,event_logo,created_by,created_on,del_status) " & _
            " VALUES (@event_title, @event_category, @short_description, " & _
            " @long_description, @status, @iscoming_soon, @is_everyday,@on_sundays,@on_mondays," & _
            "@on_tuesdays,@on_wednesdays,@on_thursdays,@on_fridays,@on_saturdays,@timing,'Logo',1,getdate(),'True'); select scope_identity()"
                    Else
                        ' This sub-save UPDATE rewrites only the form's own fields and leaves the
                        ' creation columns set by the first insert untouched.
                        cmdComm.CommandText = "UPDATE event_master SET event_title=@event_title,event_category =@event_category, " & _
                          "short_description=@short_description ,long_description =@long_description, status = @status,iscoming_soon = @iscoming_soon,is_everyday=@is_everyday,on_sundays=@on_sundays, " & _
                          "on_mondays=@on_mondays,on_tuesdays=@on_tuesdays, on_wednesdays=@on_wednesdays,on_thursdays=@on_thursdays, on_fridays=@on_fridays, on_saturdays=@on_saturdays, " & _
                          "timing=@timing WHERE event_id=@event_id; select @event_id"
                        cmdComm.Parameters.AddWithValue("@event_id", hdnSubSaveId.Value)
                    End If
                    cmdComm.Parameters.AddWithValue("@event_title", txtEventTitle.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                    cmdComm.Parameters.AddWithValue("@short_description", txtShortDescription.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@long_description", txtLongDescription.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@status", eve_status)
                    cmdComm.Parameters.AddWithValue("@iscoming_soon", is_coming_soon)
                    cmdComm.Parameters.AddWithValue("@is_everyday", is_everyday)
                    cmdComm.Parameters.AddWithValue("@on_sundays", is_sundays)
                    cmdComm.Parameters.AddWithValue("@on_mondays", is_mondays)
                    cmdComm.Parameters.AddWithValue("@on_tuesdays", is_tuesdays)
                    cmdComm.Parameters.AddWithValue("@on_wednesdays", is_wednesdays)
                    cmdComm.Parameters.AddWithValue("@on_thursdays", is_thursdays)
                    cmdComm.Parameters.AddWithValue("@on_fridays", is_fridays)
                    cmdComm.Parameters.AddWithValue("@on_saturdays", is_saturdays)
                    cmdComm.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                    ' ExecuteScalar returns an Object that Visual Basic converts to Integer here.
                    ' For a new row, scope_identity() comes back as a decimal, and this conversion
                    ' makes eid usable as the key for the child inserts below.
                    eid = cmdComm.ExecuteScalar()
                    ' The same command object is reused for every child statement, so the master
                    ' statement's parameters must not carry over.
                    cmdComm.Parameters.Clear()

                    ' hdnSubSave is "Y" only while an add-another handler is running. Storing the
                    ' new id then makes the next add-another click, or the final save, reuse this
                    ' event through the UPDATE branch instead of inserting a second one.
                    If hdnSubSave.Value = "Y" Then
                        hdnSubSaveId.Value = eid
                    End If
                    ' The sender decides which child rows are written: the save button writes all
                    ' four kinds, while each add-another button writes only its own kind. For
                    ' example, when called from btnAddAnotherContact only the contact insert runs,
                    ' and any chosen dates wait for their own button.
                    Dim buttonId As String = CType(sender, Button).ID

                    If buttonId = "btnSaveEventDetail" Or buttonId = "btnAddAnotherDate" Then
                        If cboStartMonth.SelectedValue <> "Month" Or cboStartDay.SelectedValue <> "Day" Or cboStartYear.SelectedValue <> "Year" Or cboEndMonth.SelectedValue <> "Month" Or cboEndDay.SelectedValue <> "Day" Or cboEndYear.SelectedValue <> "Year" Then
                            'insert date

                            cmdComm.CommandText = "insert into event_daterange(event_id, start_date, end_date) VALUES (@event_id, @start_date, @end_date) "
                            cmdComm.Parameters.Clear()
                            cmdComm.Parameters.AddWithValue("@event_id", eid)
                            cmdComm.Parameters.AddWithValue("@start_date", StartDate)
                            cmdComm.Parameters.AddWithValue("@end_date", EndDate)
                            cmdComm.ExecuteNonQuery()
                        End If
                    End If

                    If buttonId = "btnSaveEventDetail" Or buttonId = "btnAddAnotherContact" Then
                        ' A contact row is written when at least one of name, email or phone has
                        ' text after trimming.
                        If txtContactName.Text.Trim() <> "" Or txtContactEmail.Text.Trim() <> "" Or txtContactPhoneNo.Text.Trim() <> "" Then
                            'insert Contact
                            cmdComm.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (@event_id, @contact_name, @contact_emailid, @contact_phoneno) "
                            cmdComm.Parameters.Clear()
                            cmdComm.Parameters.AddWithValue("@event_id", eid)
                            cmdComm.Parameters.AddWithValue("@contact_name", txtContactName.Text.Trim())
                            cmdComm.Parameters.AddWithValue("@contact_emailid", txtContactEmail.Text.Trim())
                            cmdComm.Parameters.AddWithValue("@contact_phoneno", txtContactPhoneNo.Text.Trim())
                            cmdComm.ExecuteNonQuery()
                        End If
                    End If

                    If buttonId = "btnSaveEventDetail" Or buttonId = "btnAnotherSpLogo" Then
                        If fuSponsorsLogo.HasFile Then
                            ' SponsorLogo builds its command on the shared connection but leaves
                            ' it outside the transaction. SqlClient will not execute a command on
                            ' a connection with a pending local transaction unless the command is
                            ' enlisted, so the next line enlists it. The HasFile check above means
                            ' a command, not Nothing, comes back.
                            cmdComm = SponsorLogo(eid)
                            cmdComm.Transaction = trans
                            cmdComm.ExecuteNonQuery()
                        End If
                    End If

                    If buttonId = "btnSaveEventDetail" Or buttonId = "btnAnotherEventLogo" Then
                        If fuEventsLogo.HasFile Then
                            ' Same enlistment as for the sponsor logo: the command EventLogo
                            ' returns must join the open transaction before it runs.
                            cmdComm = EventLogo(eid)
                            cmdComm.Transaction = trans
                            cmdComm.ExecuteNonQuery()
                        End If
                    End If

                    ' Commits the event_master row together with every child row written above.
                    trans.Commit()

                    ' A plain save, with no stored sub-save id, returns to Event.aspx. When a
                    ' sub-save id exists, the page leaves only if hdnSubSave is "N", as on a
                    ' direct click of the save button. When an add-another handler called in,
                    ' hdnSubSave is still "Y" and the user stays on the page to keep adding items.
                    ' The redirect does not end the response, so the Finally still closes the
                    ' connection.
                    If hdnSubSaveId.Value = "" Then
                        lblMessage.Text = "Event Details Saved... "
                        hdnSubSaveId.Value = ""
                        Response.Redirect("Event.aspx", False)
                    Else
                        If hdnSubSaveId.Value <> "" And hdnSubSave.Value = "N" Then
                            lblMessage.Text = "Event Details Saved... "
                            hdnSubSaveId.Value = ""
                            Response.Redirect("Event.aspx", False)
                        End If
                    End If
                Catch ex As Exception
                    ' Rollback undoes the master row and any child rows written so far. The
                    ' exception text is shown, and the user stays on the page with the form as
                    ' posted.
                    trans.Rollback()
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try

            Else
                Exit Sub
            End If
        End If
        ' end if condition for insert

        '=============Start of update portion of Event ============================
        If btnSaveEventDetail.CommandName = "Update" Then
            ' Update mode, set by Page_Load when an event id arrived through session. It checks
            ' the same required fields, then in one transaction rewrites the event_master row
            ' named by hdnUpdateEventId and every date range and contact row shown in the grids.
            ' Entries typed into the add fields are written by the add-another buttons, not here.
            If Validate_Form() Then

                If chkActive.Checked = True Then
                    eve_status = True
                Else
                    eve_status = False
                End If
                If chkComingSoon.Checked = True Then
                    is_coming_soon = True
                Else
                    is_coming_soon = False
                End If
                If chkActive.Checked = True Then
                    eve_status = True      'EStatus
                Else
                    eve_status = False
                End If

                If chkEveryDayAt.Checked = True Then
                    is_everyday = True
                Else
                    is_everyday = False
                End If
                If chkSunday.Checked = True Then
                    is_sundays = True
                Else
                    is_sundays = False
                End If
                If chkMonday.Checked = True Then
                    is_mondays = True
                Else
                    is_mondays = False
                End If
                If chkTuesday.Checked = True Then
                    is_tuesdays = True
                Else
                    is_tuesdays = False
                End If
                If chkWednesday.Checked = True Then
                    is_wednesdays = True
                Else
                    is_wednesdays = False
                End If
                If chkThursdays.Checked = True Then
                    is_thursdays = True
                Else
                    is_thursdays = False
                End If
                If chkFridays.Checked = True Then
                    is_fridays = True
                Else
                    is_fridays = False
                End If
                If chkSatardays.Checked = True Then
                    is_saturdays = True
                Else
                    is_saturdays = False
                End If
                Dim cmdComm As New SqlCommand
                Conn.Open()
                cmdComm.Connection = Conn
                Dim trans As SqlTransaction
                trans = Conn.BeginTransaction
                cmdComm.Transaction = trans
                Try
                    ' This UPDATE also sets event_logo and created_by to fixed values, which the
                    ' sub-save UPDATE in the Save branch leaves alone.
                    cmdComm.CommandText = "UPDATE event_master SET event_title=@event_title,event_category =@event_category, " & _
                      "short_description=@short_description ,long_description =@long_description, status = @status,iscoming_soon = @iscoming_soon,is_everyday=@is_everyday,on_sundays=@on_sundays, " & _
                      "on_mondays=@on_mondays,on_tuesdays=@on_tuesdays, on_wednesdays=@on_wednesdays,on_thursdays=@on_thursdays, on_fridays=@on_fridays, on_saturdays=@on_saturdays, " & _
                     "timing=@timing,event_logo='Logo',created_by=1 " & _
                      "WHERE event_id=@event_id "
                    cmdComm.Parameters.AddWithValue("@event_title", txtEventTitle.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@event_category", cboCategory.SelectedValue)
                    cmdComm.Parameters.AddWithValue("@short_description", txtShortDescription.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@long_description", txtLongDescription.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@status", eve_status)
                    cmdComm.Parameters.AddWithValue("@iscoming_soon", is_coming_soon)
                    cmdComm.Parameters.AddWithValue("@is_everyday", is_everyday)
                    cmdComm.Parameters.AddWithValue("@on_sundays", is_sundays)
                    cmdComm.Parameters.AddWithValue("@on_mondays", is_mondays)
                    cmdComm.Parameters.AddWithValue("@on_tuesdays", is_tuesdays)
                    cmdComm.Parameters.AddWithValue("@on_wednesdays", is_wednesdays)
                    cmdComm.Parameters.AddWithValue("@on_thursdays", is_thursdays)
                    cmdComm.Parameters.AddWithValue("@on_fridays", is_fridays)
                    cmdComm.Parameters.AddWithValue("@on_saturdays", is_saturdays)
                    cmdComm.Parameters.AddWithValue("@timing", txtTimeofDay.Text.Trim())
                    cmdComm.Parameters.AddWithValue("@event_id", hdnUpdateEventId.Value.Trim())
                    cmdComm.ExecuteNonQuery()

                    ' Each grid row carries its date range id in a label and has its own six
                    ' dropdowns. The local variables named like the page's add-range dropdowns
                    ' shadow those controls inside this loop, so the dates are read from the row,
                    ' not from the add fields.
                    For Each gridRow As GridViewRow In grdAnotherDateRange.Rows
                        Dim dateRangeId As Integer = CType(CType(gridRow.FindControl("lblDateRangeId"), Label).Text.ToString(), Integer)
                        Dim cboStartMonth As DropDownList = CType(gridRow.FindControl("cboStartMonth"), DropDownList)
                        Dim cboStartDay As DropDownList = CType(gridRow.FindControl("cboStartDay"), DropDownList)
                        Dim cboStartYear As DropDownList = CType(gridRow.FindControl("cboStartYear"), DropDownList)
                        Dim cboEndMonth As DropDownList = CType(gridRow.FindControl("cboEndMonth"), DropDownList)
                        Dim cboEndDay As DropDownList = CType(gridRow.FindControl("cboEndDay"), DropDownList)
                        Dim cboEndYear As DropDownList = CType(gridRow.FindControl("cboEndYear"), DropDownList)
                        Dim _StartDate, _EndDate As Date
                        ' Exit Sub still runs the outer Finally. Closing the connection with the
                        ' transaction uncommitted discards the event_master update made above, so
                        ' nothing from this click is kept.
                        Try
                            _StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
                            _EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""
                        Catch ex As Exception
                            lblMessage.Text = "* Not a Valid Date!"
                            Exit Sub
                        End Try

                        cmdComm.CommandText = "UPDATE event_daterange SET start_date =@start_date,end_date=@end_date WHERE date_range_id=@date_range_id "
                        cmdComm.Parameters.Clear()
                        cmdComm.Parameters.AddWithValue("@start_date", _StartDate)
                        cmdComm.Parameters.AddWithValue("@end_date", _EndDate)
                        cmdComm.Parameters.AddWithValue("@date_range_id", dateRangeId)
                        cmdComm.ExecuteNonQuery()
                    Next

                    ' Contact rows are rewritten from each grid row's text boxes, keyed by the
                    ' contact id held in that row's label.
                    For Each gridRow As GridViewRow In grdContact.Rows

                        Dim contactid As String = CType(gridRow.FindControl("lblcontactid"), Label).Text.ToString()
                        Dim ContactName As String = CType(gridRow.FindControl("txtCntName"), TextBox).Text.ToString()
                        Dim ContactEmail As String = CType(gridRow.FindControl("txtContEmail"), TextBox).Text.ToString()
                        Dim ContactPhone As String = CType(gridRow.FindControl("txtContPhone"), TextBox).Text.ToString()
                        cmdComm.CommandText = "update event_contacts set contact_name= @contact_name,  contact_emailid=@contact_emailid, contact_phoneno=@contact_phoneno   where contact_id=@contact_id"
                        cmdComm.Parameters.Clear()
                        cmdComm.Parameters.AddWithValue("@contact_name", ContactName)
                        cmdComm.Parameters.AddWithValue("@contact_emailid", ContactEmail)
                        cmdComm.Parameters.AddWithValue("@contact_phoneno", ContactPhone)
                        cmdComm.Parameters.AddWithValue("@contact_id", contactid)
                        cmdComm.ExecuteNonQuery()
                    Next

                    ' Commits the master update and every grid row update together.
                    trans.Commit()
                    lblMessage.Text = "Event Details Updated... "
                    Response.Redirect("Event.aspx")


                Catch ex As Exception
                    trans.Rollback()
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
    ''' Checks the three required inputs and builds one message listing every problem, joined with
    ''' &lt;BR&gt; so each shows on its own line. For example, with a category chosen but the title
    ''' and short description empty, the label reads "* Please enter Event Title!&lt;BR&gt;* Please
    ''' enter Short Description!" and False is returned. The text boxes are compared untrimmed, so a
    ''' title made only of spaces passes. Messages are appended to whatever the label already holds.
    ''' </summary>
    Protected Function Validate_Form()
        Dim Success As Boolean = True

        If txtEventTitle.Text = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text & "<BR>* Please enter Event Title!"
            Else
                lblMessage.Text = "* Please enter Event Title!"
            End If
            Success = False
        End If

        If cboCategory.SelectedValue = "Choose a Category" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text & "<BR>* Please Select Category!"
            Else
                lblMessage.Text = "* Please Select Category!"
            End If
            Success = False
        End If

        If txtShortDescription.Text = "" Then
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text & "<BR>* Please enter Short Description!"
            Else
                lblMessage.Text = "* Please enter Short Description!"
            End If
            Success = False
        End If

        If Success = False Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lists the current event's date ranges, newest first, using hdnUpdateEventId in edit mode and
    ''' otherwise the id a sub-save stored. DATENAME returns the month as its name and the day and
    ''' year as text, each in its own column. When no ranges are found, the grid is not rebound.
    ''' </summary>
    Protected Sub Bind_AddAnother_DateRange_to_Grid()
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim dsData As New DataSet
            Dim str As String = "SELECT date_range_id,DATENAME(month,start_date)as Start_Month,DATENAME(day,start_date)as Start_Day,DATENAME(year,start_date)as Start_Year, DATENAME(month,end_date)as End_Month,DATENAME(day,end_date)as End_Day,DATENAME(year,end_date)as End_Year FROM event_daterange WHERE event_id=@event_id ORDER BY date_range_id DESC"
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                eventIdValue = hdnUpdateEventId.Value
            Else
                eventIdValue = hdnSubSaveId.Value
            End If

            Dim sqlAdp As New SqlDataAdapter(str, Conn)
            sqlAdp.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            ' A failed query shows a general message and returns before the counter label below is
            ' updated.
            Try
                sqlAdp.Fill(dsData)
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            End Try

            If dsData.Tables(0).Rows.Count > 0 Then
                grdAnotherDateRange.DataSource = dsData
                grdAnotherDateRange.DataBind()

                ' Rows are numbered from 1 in display order, so the newest range is number 1.
                For Each gridRow As GridViewRow In grdAnotherDateRange.Rows
                    Dim lbl As Label = CType(gridRow.FindControl("lblDateRnjNo"), Label)
                    lbl.Text = gridRow.RowIndex + 1
                Next
            End If
        End If
        ' Shows the number the next range will get: with two ranges listed it reads 3, and with an
        ' empty grid it reads 1.
        lblMaxDateRange.Text = grdAnotherDateRange.Rows.Count + 1
    End Sub

    ''' <summary>
    ''' Adds the range chosen in the six add dropdowns. In edit mode it inserts the range straight
    ''' under hdnUpdateEventId. Otherwise, the first click has no event yet, so it calls the save
    ''' handler with this button as sender; that handler validates the form, creates the event,
    ''' stores its id in hdnSubSaveId and writes only the range. Later clicks insert under the
    ''' stored id. Afterwards the grid is rebound, the dropdowns return to their placeholders and
    ''' hdnSubSave goes back to "N".
    ''' </summary>
    Protected Sub btnAddAnotherDate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddAnotherDate.Click
        ' Must be set before the dispatch, because the save handler reads it to decide whether to
        ' keep the new id and stay on the page.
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

        Bind_AddAnother_DateRange_to_Grid()
        cboStartMonth.SelectedValue = "Month"
        cboStartDay.SelectedValue = "Day"
        cboStartYear.SelectedValue = "Year"
        cboEndMonth.SelectedValue = "Month"
        cboEndDay.SelectedValue = "Day"
        cboEndYear.SelectedValue = "Year"
        ' Resetting to "N" makes a later click on the save button count as the final save, which
        ' redirects away.
        hdnSubSave.Value = "N"
    End Sub

    ''' <summary>
    ''' Writes one date range outside any transaction. The caller passes a hidden field's text,
    ''' which Visual Basic converts to Integer on the call. The dates are converted before the
    ''' placeholder check, so with all six dropdowns on their placeholders the method stops at the
    ''' invalid-date message. Database errors are shown in lblMessage, and the method returns
    ''' without throwing.
    ''' </summary>
    Protected Sub Insert_DB_DateRange(ByVal eventId As Integer)
        '===================================================================================================
        ' Save Another Date in event_ End time in event
        '=====================================================================================================
        Dim StartDate, EndDate As DateTime
        Try
            StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
            EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""
        Catch ex As Exception
            lblMessage.Text = "* Not a Valid Date!"
            Exit Sub
        End Try
        If cboStartMonth.SelectedValue <> "Month" Or cboStartDay.SelectedValue <> "Day" Or cboStartYear.SelectedValue <> "Year" Or cboEndMonth.SelectedValue <> "Month" Or cboEndDay.SelectedValue <> "Day" Or cboEndYear.SelectedValue <> "Year" Then
            Dim Sql As String = "insert into event_daterange(event_id, start_date, end_date) VALUES (@event_id, @start_date, @end_date) "

            Dim cmd As New SqlCommand(Sql, Conn)
            cmd.Parameters.AddWithValue("@event_id", eventId)
            cmd.Parameters.AddWithValue("@start_date", StartDate)
            cmd.Parameters.AddWithValue("@end_date", EndDate)
            Conn.Open()
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            Finally
                Conn.Close()
                cmd.CommandText = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works like the date button but validates the form first. In edit mode it inserts under
    ''' hdnUpdateEventId; on a new event the first click goes through the save handler to create the
    ''' event, and later clicks insert under hdnSubSaveId. The contact grid is then rebound and the
    ''' three contact boxes are emptied for the next entry.
    ''' </summary>
    Protected Sub btnAddAnotherContact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddAnotherContact.Click
        '===================================================================================================
        ' Save Another Contact in event_ End time in event
        '=====================================================================================================
        If Validate_Form() Then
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
            txtContactName.Text = ""
            txtContactEmail.Text = ""
            txtContactPhoneNo.Text = ""
            hdnSubSave.Value = "N"
        End If

    End Sub

    ''' <summary>
    ''' Inserts one contact without a transaction, and only when at least one of name, email and
    ''' phone has text after trimming. Otherwise the connection is just opened and closed. Failures
    ''' are shown in lblMessage and do not propagate.
    ''' </summary>
    Protected Sub Insert_DB_Contact(ByVal eventId As Integer)
        '===================================================================================================
        ' Save Another Contact in event_ End time in event
        '=====================================================================================================
        Dim cmd As New SqlCommand
        Conn.Open()
        cmd.Connection = Conn
        Try

            If txtContactName.Text.Trim() <> "" Or txtContactEmail.Text.Trim() <> "" Or txtContactPhoneNo.Text.Trim() <> "" Then
                cmd.CommandText = "insert into event_contacts(event_id, contact_name, contact_emailid,contact_phoneno) VALUES (@event_id, @contact_name, @contact_emailid, @contact_phoneno) "
                cmd.Parameters.AddWithValue("@event_id", eventId)
                cmd.Parameters.AddWithValue("@contact_name", txtContactName.Text.Trim())
                cmd.Parameters.AddWithValue("@contact_emailid", txtContactEmail.Text.Trim())
                cmd.Parameters.AddWithValue("@contact_phoneno", txtContactPhoneNo.Text.Trim())
                cmd.ExecuteNonQuery()

            End If
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
            cmd.CommandText = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads every contact of the current event (the edit id first, else the sub-save id) into
    ''' grdContact and numbers the rows from 1. lblContNo then shows the next number, so three
    ''' contacts make it read 4. With no contacts the grid is not rebound.
    ''' </summary>
    Sub Bind_Contact_Data()
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim str As String = "select * from event_contacts where event_id=@event_id"
            Dim eventIdValue As String
            If hdnUpdateEventId.Value <> "" Then
                eventIdValue = hdnUpdateEventId.Value
            Else
                eventIdValue = hdnSubSaveId.Value
            End If
            Dim ad As New SqlDataAdapter(str, Conn)
            ad.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim dsUser As New DataSet
            ad.Fill(dsUser)
            If dsUser.Tables(0).Rows.Count > 0 Then
                grdContact.DataSource = dsUser
                grdContact.DataBind()

                For Each gridRow As GridViewRow In grdContact.Rows
                    Dim lbl As Label = CType(gridRow.FindControl("lblContactNo"), Label)
                    lbl.Text = gridRow.RowIndex + 1
                Next
            End If
        End If
        lblContNo.Text = grdContact.Rows.Count + 1
    End Sub

    ''' <summary>
    ''' A chosen file is required before anything else; without one the handler only shows a prompt.
    ''' With a valid form it follows the same three-way dispatch as the other add-another buttons,
    ''' then rebinds the sponsor logo list.
    ''' </summary>
    Protected Sub btnAnotherSpLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnotherSpLogo.Click
        '========================================================================================
        '   Upload Sponsers Logo for sub save
        '========================================================================================== 
        lblMessage.Text = ""
        If fuSponsorsLogo.HasFile Then
            If Validate_Form() Then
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
                Bind_For_DisplaySponsorLogo()
                hdnSubSave.Value = "N"
            End If
        Else
            lblMessage.Text = "* Please Browse a File!"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared connection first, because the command SponsorLogo returns is bound to that
    ''' connection and is run at once. The command created on the first line is replaced by
    ''' SponsorLogo's command.
    ''' </summary>
    Protected Sub Insert_DB_Upload_Sponsor_Logo(ByVal eventId As Integer)
        Dim cmd As New SqlCommand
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
    ''' Reads the whole uploaded sponsor image into a byte array sized from ContentLength; a
    ''' 2048-byte file gives indexes 0 to 2047. It returns an unexecuted INSERT for
    ''' event_sponsors_logo with the bytes as a parameter. The caller owns the command and must open
    ''' the connection, and enlist the command in any open transaction, before executing it. With no
    ''' file it sets a prompt and returns Nothing.
    ''' </summary>
    Public Function SponsorLogo(ByVal eventId As Integer) As SqlCommand
        'upload Image here
        Dim sSql As String
        lblMessage.Text = ""
        Dim inputImg As Byte() = Nothing
        With fuSponsorsLogo
            If Not (.HasFile) OrElse .PostedFile Is Nothing Then
            Else
                Dim sImage As HttpPostedFile = fuSponsorsLogo.PostedFile
                ReDim inputImg(sImage.ContentLength - 1)
                sImage.InputStream.Read(inputImg, 0, sImage.ContentLength)
            End If
        End With
        If Not inputImg Is Nothing Then
            sSql = "INSERT INTO event_sponsors_logo(event_id,sponsor_graphics) VALUES(" & eventId & ", @eimg)"
            Dim cmd As New SqlCommand(sSql, Conn)
            cmd.Parameters.AddWithValue("@eimg", inputImg)
            Return cmd
        Else
            lblMessage.Text = "* Please Browse a File!"
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Binds every sponsor logo of the current event to dlSpnLogo, four to a row, with Fill
    ''' managing the connection itself. Nothing is bound when neither the edit id nor a sub-save id
    ''' is set.
    ''' </summary>
    Protected Sub Bind_For_DisplaySponsorLogo()
        Dim dlsql As String
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim eventIdValue As String
            dlsql = "SELECT * FROM event_sponsors_logo WHERE event_id=@event_id"
            If hdnUpdateEventId.Value <> "" Then
                eventIdValue = hdnUpdateEventId.Value.Trim()
            Else
                eventIdValue = hdnSubSaveId.Value.Trim()
            End If
            Dim dlda As New SqlDataAdapter(dlsql, Conn)
            dlda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim ds As New DataTable
            dlda.Fill(ds)
            dlSpnLogo.DataSource = ds
            dlSpnLogo.DataBind()
            dlSpnLogo.RepeatColumns = 4
        End If
    End Sub

    ''' <summary>
    ''' Handles a sponsor logo's delete command; the command argument carries that logo's
    ''' sponsors_id. After a successful delete the list is rebound. When the delete fails, the
    ''' message is shown and the Exit Sub skips the rebind.
    ''' </summary>
    Protected Sub DeleteImg(ByVal sender As Object, ByVal e As CommandEventArgs)

        ' CInt throws if the argument is not numeric, and that happens before the connection is
        ' opened.
        Dim sponserlogoId As Integer = CInt(e.CommandArgument())
        Dim cmdComm As New SqlCommand
        Conn.Open()
        cmdComm.Connection = Conn
        Try
            cmdComm.CommandText = "DELETE FROM event_sponsors_logo WHERE sponsors_id= @sponsors_id "
            cmdComm.Parameters.AddWithValue("@sponsors_id", sponserlogoId)
            cmdComm.ExecuteNonQuery()

        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
        End Try
        Bind_For_DisplaySponsorLogo()
    End Sub

    ''' <summary>
    ''' Follows the same flow as the sponsor logo button, but for the event logo upload and the
    ''' event_logo table, and ends by rebinding dlEventLogo.
    ''' </summary>
    Protected Sub btnAnotherEventLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnotherEventLogo.Click
        '========================================================================================
        '   Upload Events Logo for sub save
        '========================================================================================== 
        lblMessage.Text = ""
        If fuEventsLogo.HasFile Then
            If Validate_Form() Then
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
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared connection before running the command EventLogo builds on it, which
    ''' replaces the command created on the first line.
    ''' </summary>
    Protected Sub Insert_DB_Upload_Event_Logo(ByVal eventId As Integer)
        Dim cmd As New SqlCommand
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
    ''' Mirrors SponsorLogo for fuEventsLogo: it buffers the posted file's bytes and returns an
    ''' unexecuted INSERT into event_logo. The caller opens the connection and enlists the command.
    ''' With no file it sets a prompt and returns Nothing.
    ''' </summary>
    Public Function EventLogo(ByVal eventId As Integer) As SqlCommand
        'upload Image here

        Dim sSql As String
        lblMessage.Text = ""
        Dim inputImg As Byte() = Nothing
        With fuEventsLogo
            If Not (.HasFile) OrElse .PostedFile Is Nothing Then
            Else
                Dim sImage As HttpPostedFile = fuEventsLogo.PostedFile
                ReDim inputImg(sImage.ContentLength - 1)
                sImage.InputStream.Read(inputImg, 0, sImage.ContentLength)
            End If
        End With
        If Not inputImg Is Nothing Then
            sSql = "INSERT INTO event_logo(event_id,event_graphics) VALUES(" & eventId & ", @eimg)"
            Dim cmd As New SqlCommand(sSql, Conn)
            cmd.Parameters.AddWithValue("@eimg", inputImg)
            Return cmd
        Else
            lblMessage.Text = "* Please Browse a File!"
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Binds every event logo of the current event to dlEventLogo, four to a row. The edit id takes
    ''' precedence over a sub-save id, and nothing is bound when both are empty.
    ''' </summary>
    Protected Sub Bind_For_DisplayEventsLogo()
        Dim dlsql As String
        If hdnUpdateEventId.Value <> "" Or hdnSubSaveId.Value <> "" Then
            Dim eventIdValue As String
            dlsql = "SELECT * FROM event_logo WHERE event_id=@event_id"
            If hdnUpdateEventId.Value <> "" Then
                eventIdValue = hdnUpdateEventId.Value.Trim()
            Else
                eventIdValue = hdnSubSaveId.Value.Trim()
            End If

            Dim dlda As New SqlDataAdapter(dlsql, Conn)
            dlda.SelectCommand.Parameters.AddWithValue("@event_id", eventIdValue)
            Dim ds As New DataTable
            dlda.Fill(ds)
            dlEventLogo.DataSource = ds
            dlEventLogo.DataBind()
            dlEventLogo.RepeatColumns = 4
        End If
    End Sub

    Protected Sub lbtnDelImg_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Handles an event logo's delete command; the command argument carries that logo's
    ''' event_logo_id. A successful delete is followed by a rebind of the list. On failure the
    ''' message is shown and the rebind is skipped.
    ''' </summary>
    Protected Sub lbtnEvDelImg_Command(ByVal sender As Object, ByVal e As CommandEventArgs)

        Dim eventlogoId As Integer = CInt(e.CommandArgument())
        Dim cmdComm As New SqlCommand
        Conn.Open()
        cmdComm.Connection = Conn
        Try
            cmdComm.CommandText = "DELETE FROM event_logo WHERE event_logo_id= @event_logo_id "
            cmdComm.Parameters.AddWithValue("@event_logo_id", eventlogoId)
            cmdComm.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
        End Try
        Bind_For_DisplayEventsLogo()
    End Sub

    Protected Sub lbtnEvDelImg_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
End Class
