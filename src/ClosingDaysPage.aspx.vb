Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls

Partial Public Class ClosingDaysPage
    Inherits System.Web.UI.Page
    Dim Conn As New SqlConnection
    Dim dayno As Integer

    'Declaring the StartDate and EndDate VARIABLES
    Dim StartDate As Date = "January 1 1900"
    Dim EndDate As Date = "January 1 1900"

    'This function is used to check the session values when the page is loaded 

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session value is Nothing, which VB compares equal to "", so that case also
        ' redirects to the login page.
        If Session("user_id") = "" Then
            Response.Redirect("Login.aspx")
        Else
            ' Set on every request because the page, and so Conn, is created anew for each one.
            Conn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
            If Not IsPostBack Then
                'first display the validation
                'For starters edit date sunday is selected so get edit dates for sunday ..just to display
                Call Display_validation(Get_DayNo())
                'Get the data for the first day that has a weekly closing set
                GetWeekDaysData(0)

                'To Bind the single day closures in the grid
                Call Bind_Single_Close_Date()
                'To SET The MESSAGE FOR SINGLE DAY CLOSED
                txtSingleDayClosedMsg.Text = ""
                ' Hidden on the first request, even after the bind above has shown it. Later
                ' requests keep it as the last one left it; btnAddSingleDay_Click shows it.
                pnlSingleDtRange.Visible = False
            End If
        End If
    End Sub

    'Bind the exception date ranges to the grid for the specific day
    Protected Sub Bind_Exception_dateRange_to_Grid(ByVal weekDayId)
        Dim ds As New DataSet
        ' DATENAME splits each date into text parts. A start date of 5 March 2024 gives
        ' Start_Month "March", Start_Day "5" and Start_Year "2024".
        Dim sql As String = "SELECT rangeid,DATENAME(month,startdate)as Start_Month,DATENAME(day,startdate)as Start_Day," & _
                "DATENAME(year,startdate)as Start_Year,DATENAME(month,enddate)as End_Month," & _
                "DATENAME(day,enddate)as End_Day,DATENAME(year,enddate)as End_Year FROM holiday_exception " & _
                "WHERE weekday_id=@weekDayId"
        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, Conn)
        ' The parameter is a Holiday_ID from WeekDayHolidays, as passed by GetWeekDaysData, not
        ' the 1 to 7 day number.
        da.SelectCommand.Parameters.AddWithValue("@weekDayId", weekDayId)
        Try
            da.Fill(ds)
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        End Try

        If ds.Tables(0).Rows.Count > 0 Then
            grdClosingDays.DataSource = ds
            grdClosingDays.DataBind()

            'Code for displaying the row no in the grid
            Dim gv As GridViewRow
            Dim lbl As Label
            For Each gv In grdClosingDays.Rows
                lbl = CType(gv.FindControl("lblDateRnjNo"), Label)
                ' RowIndex is zero-based, so the first row shows 1.
                lbl.Text = gv.RowIndex + 1
            Next
            'To Set the Max Date Range
            lblMaxDateRange.Text = grdClosingDays.Rows.Count + 1
        Else
            'If no data is available for the selected day
            grdClosingDays.DataBind()
            lblMaxDateRange.Text = ""

        End If
        'while binding the DateRange.. make the start and end date to default so if user clicks add another date..He/She should select a new DateRange
        cboStartMonth.SelectedValue = "Month"
        cboStartDay.SelectedValue = "Day"
        cboStartYear.SelectedValue = "Year"
        cboEndMonth.SelectedValue = "Month"
        cboEndDay.SelectedValue = "Day"
        cboEndYear.SelectedValue = "Year"
    End Sub
    'This event is fired when the user clicks on AddAnotherDate Button
    Protected Sub btnAddAnotherDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAnotherDate.Click
        lblMessage.Text = ""
        pnlExceptionDtRange.Visible = True
        ' btnSave_Click does the whole save for the selected day: the message, the new range,
        ' edits to the listed ranges, and any single closed day entered. It does not read its
        ' sender argument.
        btnSave_Click(btnAddAnotherDate, e) 'even though the the user didnt show the second date range,it is added to db

        'If save class gives no error message set the start and end date to default so that the another daterange is not again added 
        If lblMessage.Text = "" Then
            cboStartMonth.Focus()
            cboStartMonth.SelectedValue = "Month"
            cboStartDay.SelectedValue = "Day"
            cboStartYear.SelectedValue = "Year"
            cboEndMonth.SelectedValue = "Month"
            cboEndDay.SelectedValue = "Day"
            cboEndYear.SelectedValue = "Year"
        Else
            lblMessage.Focus()
        End If
    End Sub

    'Gets the weekly closing data of a day and displays it with its exception date ranges
    Protected Sub GetWeekDaysData(ByVal holidayNo)
        lblMessage.Text = ""
        Dim da As SqlDataAdapter
        Dim ds As New DataSet
        Dim str As String
        ' 0 selects the lowest Holiday_Day_No stored, i.e. the earliest weekday that has a weekly
        ' closing. The parameter is added on both paths, but only the second query uses it.
        If holidayNo = 0 Then
            str = "SELECT Holiday_ID,Message,Holiday_Day_No FROM WeekDayHolidays WHERE Holiday_Day_No=(SELECT MIN(Holiday_Day_No) FROM WeekDayHolidays)"
        Else
            'Get the record of the selected day
            str = "SELECT Holiday_ID,Message,Holiday_Day_No FROM WeekDayHolidays WHERE Holiday_Day_No=@holdiayNo "
        End If
        da = New SqlDataAdapter(str, Conn)
        da.SelectCommand.Parameters.AddWithValue("@holdiayNo", holidayNo)
        Try
            da.Fill(ds)
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        End Try

        ' For a value from 1 to 7, exactly one weekday radio ends up checked.
        If (ds.Tables(0).Rows.Count > 0) Then
            'Here for every selected radiobutton it dispalys record 
            'Here i'm checking for every holiday no,if it is equal to the selected radiobuttons value then according to the value the radiobutton is displayed
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 1) Then
                rbtSunday.Checked = True
            Else : rbtSunday.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 2) Then
                rbtMonday.Checked = True
            Else : rbtMonday.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 3) Then
                rbtTuesday.Checked = True
            Else : rbtTuesday.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 4) Then
                rbtWednesday.Checked = True
            Else : rbtWednesday.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 5) Then
                rbtThursdays.Checked = True
            Else : rbtThursdays.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 6) Then
                rbtFridays.Checked = True
            Else : rbtFridays.Checked = False
            End If
            If (ds.Tables(0).Rows(0)("Holiday_Day_No") = 7) Then
                rbtSatardays.Checked = True
            Else : rbtSatardays.Checked = False
            End If

            txtClosedMsg.Text = ds.Tables(0).Rows(0)("Message").ToString
            'Retrieve the exception dates for all the weeks from Holiday_exception and display in the holiday_exception
            Bind_Exception_dateRange_to_Grid(ds.Tables(0).Rows(0)("Holiday_ID"))
            Display_validation(ds.Tables(0).Rows(0)("Holiday_Day_No"))
        Else
            grdClosingDays.DataBind()
            pnlExceptionDtRange.Visible = False
            lblExpt.Visible = False
            btnAddAnotherDate.Visible = False
            btnClearAllDtranges.Visible = False
            lblMaxDateRange.Text = ""
            txtClosedMsg.Text = ""
        End If
    End Sub
    
    Protected Sub btnEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEvent.Click
        'Redirecting the User To Event page
        Response.Redirect("Event.aspx")
    End Sub

    Protected Sub btnCategories_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCategories.Click
        'Redirecting the User To Category page
        Response.Redirect("Category.aspx")
    End Sub

    Protected Sub btnClosedDates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClosedDates.Click
        'Redirecting the User To ClosedDate page
        Response.Redirect("ClosedDates.aspx")
    End Sub

    Protected Sub btnUsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUsers.Click
        'Redirecting the User To Users page
        Response.Redirect("Users.aspx")
    End Sub

    'The function get_dayno is used to get wat ever day is selected in the radio button
    Function Get_DayNo() As Integer
        'For getting the day no..except sat
        If rbtSunday.Checked = True Then
            ' The numbering 1 = Sunday to 7 = Saturday matches Holiday_Day_No and
            ' Display_validation.
            dayno = 1
        ElseIf rbtMonday.Checked = True Then
            dayno = 2
        ElseIf rbtTuesday.Checked = True Then
            dayno = 3
        ElseIf rbtWednesday.Checked = True Then
            dayno = 4
        ElseIf rbtThursdays.Checked = True Then
            dayno = 5
        ElseIf rbtFridays.Checked = True Then
            dayno = 6
        Else
            ' When none of Sunday to Friday is checked, Saturday is checked here as a side effect,
            ' so the result is always 1 to 7.
            rbtSatardays.Checked = True
            dayno = 7
        End If
        Return dayno
    End Function

    'This is the function Used to validate date
    Protected Function Validate_Date() As Boolean
        'make the error message empty
        lblMessage.Text = ""
        'If month is not equal to day and  day is not equal to year then check for the validity of the date
        If cboStartMonth.SelectedValue <> "Month" Or cboStartDay.SelectedValue <> "Day" Or cboStartYear.SelectedValue <> "Year" Or cboEndMonth.SelectedValue <> "Month" Or cboEndDay.SelectedValue <> "Day" Or cboEndYear.SelectedValue <> "Year" Then
            ' Moving any one of the six dropdowns off its placeholder makes all six required. The
            ' parts are joined as Month-Day-Year, e.g. "March-5-2024", and converted to Date. A
            ' placeholder left in any part, or a day the month lacks such as "February-30-2024",
            ' fails the conversion.
            Try
                StartDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
                EndDate = "" & cboEndMonth.SelectedValue & "-" & cboEndDay.SelectedValue & "-" & cboEndYear.SelectedValue & ""
            Catch ex As Exception
                'If any error occurs display error message
                lblMessage.Text = "* Please enter a valid date!"
                cboStartMonth.Focus()
                Return False
            End Try
        End If
        'Check for the validty of the dates
        If (StartDate > EndDate) Then
            'Display Error message if given date range is invalid
            If lblMessage.Text <> "" Then
                lblMessage.Text = lblMessage.Text & "<BR>* Start date should not be greater than end date!"
            Else : lblMessage.Text = "* Start date should not be greater than end date!"
            End If
            cboStartMonth.Focus()
            Return False
        End If
        ' Also reached with both dates still at the sentinel when no range was entered. They are
        ' equal, so the check above passes and callers then skip the insert.
        Return True
    End Function

    'This event is clicked when the user clicks on the save button
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'For reomving error message
        lblMessage.Text = ""
        'For getting the day no
        dayno = Get_DayNo()
        'Checq for the radio button whether it will be closed or open
        'Declaring the  da, ds and str variables
        Dim da As SqlDataAdapter
        Dim ds As DataSet
        Dim str As String
        'If radio button value is closed then do this.
        If rbtClosed.Checked = True Then
            'Get the day numbers already stored in the WeekDayHolidays TABLE
            str = "SELECT Holiday_Day_No FROM WeekDayHolidays"
            da = New SqlDataAdapter(str, Conn)
            ds = New DataSet
            Try
                da.Fill(ds)
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            End Try
            Dim HolidayId As Integer = 0
            Dim cNew As Boolean = True
            If ds.Tables(0).Rows.Count > 0 Then
                For HolidayId = 0 To ds.Tables(0).Rows.Count - 1
                    ' Item(0) is Holiday_Day_No. A match means the day already has a
                    ' WeekDayHolidays row, so that row is updated instead of a new one inserted.
                    If dayno = ds.Tables(0).Rows(HolidayId).Item(0) Then
                        cNew = False
                        Exit For
                    End If
                Next
            End If
            Dim cmd As New SqlCommand
            ' Get the hoiday_#
            Conn.Open()
            cmd.Connection = Conn
            'Start a local transaction
            Dim sqlTran As SqlTransaction
            ' One transaction covers the message row, the new range and the edits to the listed
            ' ranges. The Catch below rolls it back explicitly, while the early exits rely on the
            ' connection close to do it.
            sqlTran = Conn.BeginTransaction

            'Enlist cmd in the transaction
            cmd.Transaction = sqlTran
            Try
                If cNew = True Then
                    'Insert the WeekDayHolidays for a new entry
                    cmd.CommandText = "INSERT INTO WeekDayHolidays VALUES(@dayno,@message)"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@dayno", dayno)
                    cmd.Parameters.AddWithValue("@message", txtClosedMsg.Text.ToString)
                    cmd.ExecuteNonQuery()
                    'Get the Holiday_ID from the WeekDayHolidays which is assigned as the foreign key of the Holiday_exception
                    cmd.CommandText = "SELECT Holiday_ID FROM WeekDayHolidays WHERE Holiday_Day_No=@dayno"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@dayno", dayno)
                    ' Read back after the insert so the new range gets the key of the row just
                    ' added. The lookup is by day number, which the scan above found absent before
                    ' the insert.
                    Dim hol_id As Integer = cmd.ExecuteScalar()
                    'Validate the date
                    If Validate_Date() = False Then
                        Exit Sub
                    Else
                        'If a date range is given it is inserted into the database
                        If StartDate <> "January 1 1900" Or EndDate <> "January 1 1900" Then
                            cmd.CommandText = "INSERT INTO holiday_exception(weekday_id,startdate,enddate,status,ceatedby,createdon) VALUES( @hol_id,@StartDate,@EndDate,'True',@user_id,getdate())"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@hol_id", hol_id)
                            cmd.Parameters.AddWithValue("@StartDate", StartDate)
                            cmd.Parameters.AddWithValue("@EndDate", EndDate)
                            cmd.Parameters.AddWithValue("@user_id", Session("user_id"))
                            cmd.ExecuteNonQuery()
                        End If
                    End If
                Else
                    'For selecting the holiday_ID which is the foreign key of the HOLIDAY_EXCEPTION from the WeekDayHolidays TABLE
                    cmd.CommandText = "SELECT Holiday_ID FROM WeekDayHolidays WHERE Holiday_Day_No=@dayno"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@dayno", dayno)
                    Dim hol_id As Integer = cmd.ExecuteScalar()
                    'When Save button is clicked Update the WeekDayHolidays for an existing entry for the corresponding day if the message is changed
                    cmd.CommandText = "UPDATE WeekDayHolidays SET Message=@message WHERE Holiday_Day_No=@dayno"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@message", txtClosedMsg.Text.ToString)
                    cmd.Parameters.AddWithValue("@dayno", dayno)
                    cmd.ExecuteNonQuery()
                    'Validate the date
                    If Validate_Date() = False Then
                        Exit Sub
                    Else
                        'If a date range is given it is inserted into the database
                        If StartDate <> "January 1 1900" Or EndDate <> "January 1 1900" Then
                            cmd.CommandText = "INSERT INTO holiday_exception(weekday_id,startdate,enddate,status,ceatedby,createdon) VALUES( @hol_id,@StartDate,@EndDate,'True',@user_id,getdate() )"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@hol_id", hol_id)
                            cmd.Parameters.AddWithValue("@StartDate", StartDate)
                            cmd.Parameters.AddWithValue("@EndDate", EndDate)
                            cmd.Parameters.AddWithValue("@user_id", Session("user_id"))
                            cmd.ExecuteNonQuery()
                        End If
                    End If
                    'Take the data from existing daterange grid and update the exception table
                    Dim gvr As GridViewRow
                    Dim grdStartMonth As DropDownList
                    Dim grdStartDay As DropDownList
                    Dim grdStartYear As DropDownList
                    Dim grdEndMonth As DropDownList
                    Dim grdEndDay As DropDownList
                    Dim grdEndYear As DropDownList

                    ' Every listed range is rewritten from its row's dropdowns on each save,
                    ' whether or not it was changed.
                    For Each gvr In grdClosingDays.Rows
                        ' The label holds the rangeid, and VB converts its text to Integer.
                        Dim dateRangeId As Integer = CType(gvr.FindControl("lblDateRangeId"), Label).Text.ToString
                        grdStartMonth = CType(gvr.FindControl("cboStartMonth"), DropDownList)
                        grdStartDay = CType(gvr.FindControl("cboStartDay"), DropDownList)
                        grdStartYear = CType(gvr.FindControl("cboStartYear"), DropDownList)
                        grdEndMonth = CType(gvr.FindControl("cboEndMonth"), DropDownList)
                        grdEndDay = CType(gvr.FindControl("cboEndDay"), DropDownList)
                        grdEndYear = CType(gvr.FindControl("cboEndYear"), DropDownList)
                        Try
                            'Make the StartDATE and EndDate in the required format to compare and execute sql statement accordingly
                            Dim grdStartDate As Date = "" & grdStartMonth.SelectedValue & "-" & grdStartDay.SelectedValue & "-" & grdStartYear.SelectedValue & ""
                            Dim grdEndDate As Date = "" & grdEndMonth.SelectedValue & "-" & grdEndDay.SelectedValue & "-" & grdEndYear.SelectedValue & ""
                            If grdStartDate > grdEndDate Then
                                If lblMessage.Text <> "" Then
                                    lblMessage.Text = lblMessage.Text & "<BR>* Start date should not be greater than end date!"
                                Else : lblMessage.Text = "* Start date should not be greater than end date!"
                                End If
                                grdStartMonth.Focus()
                                ' A reversed range in any grid row ends the whole save before
                                ' Commit. The message update, the new range and the rows already
                                ' rewritten in this loop are all rolled back when the outer
                                ' Finally closes the connection.
                                Exit Sub
                            End If

                            cmd.CommandText = "UPDATE holiday_exception SET startdate =@grdStartDate,enddate=@grdEndDate WHERE rangeid=@drndateRangeId "
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@grdStartDate", grdStartDate)
                            cmd.Parameters.AddWithValue("@grdEndDate", grdEndDate)
                            cmd.Parameters.AddWithValue("@drndateRangeId", dateRangeId)
                            cmd.ExecuteNonQuery()

                        Catch ex As Exception
                            lblMessage.Text = "* Please enter a valid date!"
                            Exit Sub
                        End Try
                    Next
                End If
                'Commit the transaction
                sqlTran.Commit()
            Catch ex As Exception
                'Rollback the transaction if any error occured
                sqlTran.Rollback()
                'Display the exception
                lblMessage.Text = ex.Message
                Exit Sub
            Finally
                'Close the connection
                Conn.Close()
            End Try
            'Displays the exception daterange into the grid when save button is clicked 
            GetWeekDaysData(dayno)

        End If

        'If the button is open then first find the holiday_ID And delete all the rows corresponding to the holiday_ID in the  HOLIDAY_EXCEPTION
        If rbtOpen.Checked = True Then
            ' Open removes the day's weekly closing: first its ranges in holiday_exception, then
            ' the WeekDayHolidays row they reference through weekday_id.
            Dim cmd As New SqlCommand
            Conn.Open()
            cmd.Connection = Conn
            'Start a local transaction
            Dim sqlTran As SqlTransaction
            sqlTran = Conn.BeginTransaction

            'Enlist cmd in the transaction
            cmd.Transaction = sqlTran
            Try
                'For selecting the holiday_ID which is the foreign key of the HOLIDAY_EXCEPTION from the WeekDayHolidays TABLE
                cmd.CommandText = "SELECT Holiday_ID FROM WeekDayHolidays WHERE Holiday_Day_No=@dayno"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@dayno", dayno)
                ' If the day has no row, ExecuteScalar returns Nothing and hol_id becomes 0.
                Dim hol_id As Integer = cmd.ExecuteScalar()
                'Delete the corresponding rows from the Holiday_exception
                cmd.CommandText = "DELETE FROM holiday_exception WHERE rangeid IN(SELECT rangeid FROM holiday_exception WHERE weekday_id=@hol_id) "
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@hol_id", hol_id)
                cmd.ExecuteNonQuery()
                'For deleting the corresponding rows from the WeekDayHolidays for the particular HOLIDAY_ID
                cmd.CommandText = "DELETE FROM WeekDayHolidays WHERE Holiday_ID=@hol_id"
                ' Reuses the @hol_id added for the previous statement, since the parameter list is
                ' not cleared in between.
                cmd.ExecuteNonQuery()
                'Commit The transaction
                sqlTran.Commit()
            Catch ex As Exception
                'Rollback the transaction if any error occured
                sqlTran.Rollback()
                'Display the error
                lblMessage.Text = ex.Message
                Exit Sub
            Finally
                'Close the connection
                Conn.Close()
            End Try
            'When the record is deleted call the date range grid to make it blank
            GetWeekDaysData(Get_DayNo())
            'Call the function to make the radio button Checked
            Display_validation(Get_DayNo())
            lblMaxDateRange.Text = ""
            txtClosedMsg.Text = ""
        End If
        'SingleDayClosing When save is clicked
        btnAddSingleDay_Click(btnSave, e)
        Call Bind_Single_Close_Date()
    End Sub

    ''' <summary>
    ''' Sets the Open/Closed captions for day numbers 1 to 7 and checks Closed when the day has a
    ''' WeekDayHolidays row; any other number keeps the current captions. It reads
    ''' grdClosingDays.Rows, so the grid must already be bound for the same day, which
    ''' GetWeekDaysData does before calling it.
    ''' </summary>
    Private Sub Display_validation(ByVal holidayNo)
        Select Case holidayNo
            'Display Open and close radio buttons accordingly when the user selects the day
            Case 1
                rbtOpen.Text = "Open Every Sunday"
                rbtClosed.Text = "Closed Every Sunday"
            Case 2
                rbtOpen.Text = "Open Every Monday"
                rbtClosed.Text = "Closed Every Monday"
            Case 3
                rbtOpen.Text = "Open Every Tuesday"
                rbtClosed.Text = "Closed Every Tuesday"
            Case 4
                rbtOpen.Text = "Open Every Wednesday"
                rbtClosed.Text = "Closed Every Wednesday"
            Case 5
                rbtOpen.Text = "Open Every Thursday"
                rbtClosed.Text = "Closed Every Thursday"
            Case 6
                rbtOpen.Text = "Open Every Friday"
                rbtClosed.Text = "Closed Every Friday"
            Case 7
                rbtOpen.Text = "Open Every Saturday"
                rbtClosed.Text = "Closed Every Saturday"
        End Select

        ' Find_Rows_WeekDayHolidays returns the first column of the day's row, not a count, and
        ' any value above 0 is read as "this day is closed". No row, or a query error, gives 0
        ' here, so the day shows as open.
        Dim holidayRows As Integer = Find_Rows_WeekDayHolidays(holidayNo)
        'If there are Holidays set then set the radiobutton as close
        If holidayRows > 0 Then
            rbtClosed.Checked = True
            rbtOpen.Checked = False
            lblExpt.Visible = True
            btnAddAnotherDate.Visible = True
            lblExpt.Visible = True
        Else
            'If No Holidays is set then set the radio button as open 
            rbtOpen.Checked = True
            rbtClosed.Checked = False
            lblExpt.Visible = False
            btnAddAnotherDate.Visible = False
            pnlExceptionDtRange.Visible = False
            lblExpt.Visible = False
        End If

        'If No rows are found in the data grids then make btnClearAllDtranges not visible so that the user cannot access it
        If grdClosingDays.Rows.Count > 0 Then
            btnClearAllDtranges.Visible = True
        Else
            btnClearAllDtranges.Visible = False
        End If

        ' If the exceptional daterange is not visible then do not display the label '_lblExpt'
        If pnlExceptionDtRange.Visible = True Then
            lblExpt.Visible = True
        Else
            lblExpt.Visible = False
        End If
        'If one of the radio buttons are selected make both _rbtOpen and _rbtClosed visible
        If rbtSunday.Checked = True Or rbtMonday.Checked = True Or rbtTuesday.Checked = True Or rbtWednesday.Checked = True Or rbtThursdays.Checked = True Or rbtFridays.Checked = True Or rbtSatardays.Checked = True Then
            rbtOpen.Visible = True
            rbtClosed.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the first column of the first WeekDayHolidays row for the day number, or 0 when
    ''' there is none. After a query error it returns Nothing.
    ''' </summary>
    Private Function Find_Rows_WeekDayHolidays(ByVal holidayNo) As Object
        Dim cmd As New SqlCommand
        Dim holidayId As Integer
        'Open the connection
        Conn.Open()
        cmd.Connection = Conn
        cmd.CommandText = "SELECT * FROM WeekDayHolidays WHERE Holiday_Day_No=@holdiayNo "
        cmd.Parameters.AddWithValue("@holdiayNo", holidayNo)
        Try
            holidayId = cmd.ExecuteScalar
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Return Nothing
        Finally
            Conn.Close()
        End Try
        Return holidayId

    End Function

    Private Sub rbtSunday_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtSunday.CheckedChanged
        If IsPostBack = True Then
            ' GetWeekDaysData calls Display_validation only when the day has a row. Calling it
            ' again here also sets the captions and Open for a day without one.
            GetWeekDaysData(1)
            Call Display_validation(1)
        End If
    End Sub

    Private Sub rbtMonday_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMonday.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(2)
            Call Display_validation(2)
        End If
    End Sub

    Private Sub rbtTuesday_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtTuesday.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(3)
            Call Display_validation(3)
        End If
    End Sub

    Private Sub rbtWednesday_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtWednesday.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(4)
            Call Display_validation(4)
        End If
    End Sub

    Private Sub rbtThursdays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtThursdays.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(5)
            Call Display_validation(5)
        End If
    End Sub

    Private Sub rbtFridays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtFridays.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(6)
            Call Display_validation(6)
        End If
    End Sub

    Private Sub rbtSatardays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtSatardays.CheckedChanged
        If IsPostBack = True Then
            GetWeekDaysData(7)
            Call Display_validation(7)
        End If
    End Sub

    'This class is used if dlete button is clicked in the Exception Daterange grid.. this is used to delete bthe exceptional daterange
    Protected Sub btnGrdDeleteDtRange_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)

        'Get the grids first row
        Dim CmdToDeleteEx As New SqlCommand
        ' Wired from the grid markup, and CommandArgument is compared with each row's rangeid. The
        ' row's dates must convert before the delete runs, so a row showing an invalid date is not
        ' deleted.
        For Each gvr As GridViewRow In grdClosingDays.Rows
            'Get the identity of the date in the first row
            Dim dateRangeId As Integer = CType(gvr.FindControl("lblDateRangeId"), Label).Text.ToString
            If dateRangeId = e.CommandArgument Then 'click the delete btn on a particular row
                Dim grdStartMonth As DropDownList = CType(gvr.FindControl("cboStartMonth"), DropDownList)
                Dim grdStartDay As DropDownList = CType(gvr.FindControl("cboStartDay"), DropDownList)
                Dim grdStartYear As DropDownList = CType(gvr.FindControl("cboStartYear"), DropDownList)
                Dim grdEndMonth As DropDownList = CType(gvr.FindControl("cboEndMonth"), DropDownList)
                Dim grdEndDay As DropDownList = CType(gvr.FindControl("cboEndDay"), DropDownList)
                Dim grdEndYear As DropDownList = CType(gvr.FindControl("cboEndYear"), DropDownList)
                Dim grdStartDate As Date
                Dim grdEndDate As Date
                Try  'Do them like all the dates should be of the datatype Date
                    grdStartDate = "" & grdStartMonth.SelectedValue & "-" & grdStartDay.SelectedValue & "-" & grdStartYear.SelectedValue & ""
                    grdEndDate = "" & grdEndMonth.SelectedValue & "-" & grdEndDay.SelectedValue & "-" & grdEndYear.SelectedValue & ""
                    'Capture Date Format Error
                Catch ex As Exception
                    lblMessage.Text = "* Please enter a valid date!"
                    Exit Sub
                End Try
                'Delete the Exceptional Dates
                CmdToDeleteEx.Connection = Conn
                Conn.Open()
                Try
                    CmdToDeleteEx.CommandText = "DELETE FROM holiday_exception WHERE rangeid= @drndateRangeId "
                    CmdToDeleteEx.Parameters.Clear()
                    CmdToDeleteEx.Parameters.AddWithValue("@drndateRangeId", dateRangeId)
                    CmdToDeleteEx.ExecuteNonQuery()
                Catch ex As Exception
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try
                GetWeekDaysData(Get_DayNo()) 'calls to make the grid empty after deletion
                Exit For
            End If
        Next
    End Sub

    'When logout is clicked.. session is abandoned and the person is redirected to the logout pag
    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click
        ' With the session abandoned, user_id is empty on the next request, so Page_Load redirects
        ' to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub
    'This function is used to add the singleday as soon as the user clicks add singe day btn
    Protected Sub btnAddSingleDay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddSingleDay.Click
        lblMessage.Text = ""
        pnlSingleDtRange.Visible = True
        ' All three parts must be chosen, unlike Validate_Date, where choosing any one part makes
        ' the whole range required. A partly chosen date is skipped without a message.
        If cboSingleDayMonth.SelectedValue <> "Month" And cboSingleDayDay.SelectedValue <> "Day" And cboSingleDayYear.SelectedValue <> "Year" Then
            Dim singleDay As Date
            Try
                singleDay = "" & cboSingleDayMonth.SelectedValue & "-" & cboSingleDayDay.SelectedValue & "-" & cboSingleDayYear.SelectedValue & ""
            Catch ex As Exception
                'If any error occurs display error message
                lblMessage.Text = "* Please enter a valid date!"
                Exit Sub
            End Try

            Dim cmd As New SqlCommand
            Conn.Open()
            cmd.Connection = Conn
            Try  'This try block is used to put any database communication error
                cmd.CommandText = "INSERT INTO SingleDayClosing(ClosedDate,Message) VALUES( @singleDay,@message )"
                cmd.Parameters.AddWithValue("@singleDay", singleDay)
                cmd.Parameters.AddWithValue("@message", txtSingleDayClosedMsg.Text.Trim)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            Finally
                Conn.Close()
            End Try
        End If

        ' Each listed single day is rewritten from its row's dropdowns, and its message is left as
        ' it is. There is no transaction, so a failing row stops the loop with the earlier rows
        ' already saved.
        For Each gv As GridViewRow In grdAnotherDateRange.Rows
            Dim dtrangeid As Integer = CType(gv.FindControl("lblClosedDayID"), Label).Text.ToString
            Dim cboStartMonth As DropDownList = CType(gv.FindControl("cboStartMonth"), DropDownList)
            Dim cboStartDay As DropDownList = CType(gv.FindControl("cboStartDay"), DropDownList)
            Dim cboStartYear As DropDownList = CType(gv.FindControl("cboStartYear"), DropDownList)
            Dim selectedDate As Date
            Try
                selectedDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
            Catch ex As Exception
                'If any error occurs display error message
                lblMessage.Text = "* Please enter a valid date!"
                Exit Sub
            End Try
            'Making up the command
            Dim CmdUpdateSingleDay As New SqlCommand
            Conn.Open()
            CmdUpdateSingleDay.Connection = Conn
            CmdUpdateSingleDay.CommandText = "UPDATE SingleDayClosing SET ClosedDate =@selectedDate WHERE ClosedDayID=@dtrangeid "
            CmdUpdateSingleDay.Parameters.AddWithValue("@selectedDate", selectedDate)
            CmdUpdateSingleDay.Parameters.AddWithValue("@dtrangeid", dtrangeid)
            Try 'Due to  any Other Error
                CmdUpdateSingleDay.ExecuteNonQuery()
            Catch ex As Exception
                'If any error occurs display error message
                lblMessage.Text = "* Please enter a valid date!"
                Exit Sub
            Finally
                Conn.Close()
            End Try
        Next
        Call Bind_Single_Close_Date()
        'Clears the _txtSingleDayClosedMsg
        txtSingleDayClosedMsg.Text = ""
    End Sub

    'This function is created to the bind the singleday 
    Protected Sub Bind_Single_Close_Date()

        Dim ds As New DataSet
        'Retrieve the single day closing dates from singleday table
        Dim sql As String = "SELECT ClosedDayID,DATENAME(month,ClosedDate)as Month,DATENAME(day,ClosedDate)as Day," & _
            "DATENAME(year,ClosedDate)as Year,Message FROM SingleDayClosing Order By ClosedDayID"
        'Create new DataAdapter passing the sql string and the Conn variables as arguments

        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, Conn)
        'Fill the DataSet with the the result of the sql query using the Fill method of DataAdapter
        Try 'Due to connection error
            da.Fill(ds)
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        End Try
        'Check whether the dataset contains any rows in the table
        If ds.Tables(0).Rows.Count > 0 Then
            grdAnotherDateRange.DataSource = ds
            grdAnotherDateRange.DataBind()
            ' Overwritten by the reset below, so the message box ends empty after every bind.
            txtSingleDayClosedMsg.Text = (ds.Tables(0).Rows(0)("Message"))
            ' Shown when single days exist. On the first request Page_Load hides it again.
            pnlSingleDtRange.Visible = True
        Else
            grdAnotherDateRange.DataBind()
        End If
        'Reset the single day inputs
        txtSingleDayClosedMsg.Text = ""
        cboSingleDayMonth.SelectedValue = "Month"
        cboSingleDayDay.SelectedValue = "Day"
        cboSingleDayYear.SelectedValue = "Year"
    End Sub

    Protected Sub btnGrdDeleteDtRange_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Protected Sub btnGrdDeleteDtRange_Command1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        'Get the grids first row
        Dim CmdToDeleteSingleDay As New SqlCommand
        ' Same pattern as btnGrdDeleteDtRange_Command, for the single-day grid. The row's date
        ' must convert before its SingleDayClosing row is deleted.
        For Each gv As GridViewRow In grdAnotherDateRange.Rows
            'Get the identity of the date in the first row
            Dim dtrangeid As Integer = CType(gv.FindControl("lblClosedDayID"), Label).Text.ToString
            If dtrangeid = e.CommandArgument Then 'click the delete btn on a particular row
                'Get the Start Date
                Dim grdStartMonth As DropDownList = CType(gv.FindControl("cboStartMonth"), DropDownList)
                Dim grdStartDay As DropDownList = CType(gv.FindControl("cboStartDay"), DropDownList)
                Dim grdStartYear As DropDownList = CType(gv.FindControl("cboStartYear"), DropDownList)

                Dim grdStartDate As Date
                Try  'Do them like all the dates should be of the datatype Date
                    'Change the strtdt to Date
                    grdStartDate = "" & grdStartMonth.SelectedValue & "-" & grdStartDay.SelectedValue & "-" & grdStartYear.SelectedValue & ""
                    'Capture Date Format Error
                Catch ex As Exception
                    lblMessage.Text = "* Please enter a valid date!"
                    Exit Sub
                End Try

                'Delete the single closed date
                CmdToDeleteSingleDay.Connection = Conn
                Conn.Open()
                Try
                    CmdToDeleteSingleDay.CommandText = "DELETE FROM SingleDayClosing WHERE ClosedDayID= @dtrangeid "
                    CmdToDeleteSingleDay.Parameters.Clear()
                    CmdToDeleteSingleDay.Parameters.AddWithValue("@dtrangeid", dtrangeid)
                    CmdToDeleteSingleDay.ExecuteNonQuery()
                Catch ex As Exception
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try
                txtSingleDayClosedMsg.Text = ""
                Call Bind_Single_Close_Date() 'calls to make the grid empty after deletion
                Exit For
            End If
        Next
    End Sub

    Protected Sub btnGrdDeleteDtRange_Click1(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    'This function is used to delete all the daterange which is available in the grid
    Protected Sub btnClearAllDtranges_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAllDtranges.Click
        ' Clears only the day's ranges. The WeekDayHolidays row and its message stay, so the day
        ' remains closed every week.
        dayno = Get_DayNo()

        Dim cmd As New SqlCommand
        ' Get the hoiday_#
        Conn.Open()
        cmd.Connection = Conn
        'Start a local transaction
        Dim sqlTran As SqlTransaction
        sqlTran = Conn.BeginTransaction

        'Enlist cmd in the transaction
        cmd.Transaction = sqlTran
        Try
            'Get the holiday_ID which is the foreign key of the HOLIDAY_EXCEPTION from the WeekDayHolidays TABLE
            cmd.CommandText = "SELECT Holiday_ID FROM WeekDayHolidays WHERE Holiday_Day_No=@dayno"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@dayno", dayno)
            ' When the day has no row, the Nothing from ExecuteScalar becomes 0.
            Dim hol_id As Integer = cmd.ExecuteScalar()
            'Delete all the daterange available for the particular day
            cmd.CommandText = "DELETE FROM holiday_exception WHERE rangeid IN(SELECT rangeid FROM holiday_exception WHERE weekday_id=@hol_id) "
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@hol_id", hol_id)
            cmd.ExecuteNonQuery()
            sqlTran.Commit()
        Catch ex As Exception
            'Rollback in case of any error
            sqlTran.Rollback()
            lblMessage.Text = ex.Message
            Exit Sub
        Finally
            Conn.Close()
        End Try
        'Remove all the grid datas as the datas are deleted in the database
        grdClosingDays.DataBind()
        GetWeekDaysData(dayno)
        Call Display_validation(dayno)
        'Make the grid invisible,lexpt label invisible,MaxDateRange  as null
        pnlExceptionDtRange.Visible = False
        lblExpt.Visible = False
        lblMaxDateRange.Text = ""
    End Sub

    Protected Sub btnGrdEditDtRange_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    'This function is used to edit the single date range
    Protected Sub btnGrdEditDtRange_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        lblMessage.Text = ""
        'Get the grids first row
        Dim CmdToEditSingleDay As New SqlCommand
        ' The Edit button caption holds the row's state. "Edit >" loads the message for editing
        ' and switches to "Update >", and "Update >" saves the date and message and switches back.
        ' The captions must match these strings exactly, and every other row is reset to "Edit >",
        ' so only one row is in update state at a time.
        For Each gv As GridViewRow In grdAnotherDateRange.Rows
            'Get the identity of the date in the first row
            Dim dtrangeid As Integer = CType(gv.FindControl("lblClosedDayID"), Label).Text.ToString
            Dim btnGrdEdit As Button
            btnGrdEdit = CType(gv.FindControl("btnGrdEditDtRange"), Button)
            If e.CommandArgument = dtrangeid And btnGrdEdit.Text = "Edit >" Then 'click the edit btn on a particular row
                Dim cboStartMonth As DropDownList = CType(gv.FindControl("cboStartMonth"), DropDownList)
                cboStartMonth.Focus()
                btnGrdEdit.Text = "Update >"
                CmdToEditSingleDay.Connection = Conn
                Conn.Open()
                Try
                    CmdToEditSingleDay.CommandText = "SELECT Message FROM SingleDayClosing WHERE ClosedDayID= @dtrangeid "
                    CmdToEditSingleDay.Parameters.Clear()
                    CmdToEditSingleDay.Parameters.AddWithValue("@dtrangeid", dtrangeid)
                    ' The stored message goes into the shared single-day message box, which the
                    ' following Update click saves back for this row.
                    txtSingleDayClosedMsg.Text = CmdToEditSingleDay.ExecuteScalar()
                Catch ex As Exception
                    lblMessage.Text = ex.Message
                    Exit Sub
                Finally
                    Conn.Close()
                End Try

                'Code to update 
            ElseIf e.CommandArgument = dtrangeid And btnGrdEdit.Text = "Update >" Then
                'Get the Start Date
                Dim id As Integer = CType(gv.FindControl("lblClosedDayID"), Label).Text.ToString
                Dim cboStartMonth As DropDownList = CType(gv.FindControl("cboStartMonth"), DropDownList)
                Dim cboStartDay As DropDownList = CType(gv.FindControl("cboStartDay"), DropDownList)
                Dim cboStartYear As DropDownList = CType(gv.FindControl("cboStartYear"), DropDownList)
                Dim selectedDate As Date
                Try
                    selectedDate = "" & cboStartMonth.SelectedValue & "-" & cboStartDay.SelectedValue & "-" & cboStartYear.SelectedValue & ""
                Catch ex As Exception
                    'If any error occurs display error message
                    lblMessage.Text = "* Please enter a valid date!"
                    Exit Sub
                End Try
                'Update the single date
                Dim CmdUpdateSingleDay As New SqlCommand
                Conn.Open()
                CmdUpdateSingleDay.Connection = Conn
                CmdUpdateSingleDay.CommandText = "UPDATE SingleDayClosing SET ClosedDate =@selectedDate,Message=@message WHERE ClosedDayID=@id "
                CmdUpdateSingleDay.Parameters.AddWithValue("@selectedDate", selectedDate)
                CmdUpdateSingleDay.Parameters.AddWithValue("@message", txtSingleDayClosedMsg.Text.Trim)
                CmdUpdateSingleDay.Parameters.AddWithValue("@id", id)
                Try 'Due to  any Other Error
                    CmdUpdateSingleDay.ExecuteNonQuery()
                Catch ex As Exception
                    'If any error occurs display error message
                    lblMessage.Text = "* Please enter a valid date!"
                    Exit Sub
                Finally
                    Conn.Close()
                    ' Runs even when the Catch exits, so the grid is rebound from the database
                    ' after a failure as well.
                    Call Bind_Single_Close_Date()
                    'Clear the message text
                    txtSingleDayClosedMsg.Text = ""
                End Try
                btnGrdEdit.Text = "Edit >"
                ' The grid was rebound above, so the rows left in this loop are no longer its own.
                Exit For
            Else
                btnGrdEdit.Text = "Edit >"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only shows the add-range button. Nothing is saved until btnSave is clicked.
    ''' </summary>
    Protected Sub rbtClosed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtClosed.CheckedChanged
        btnAddAnotherDate.Visible = True
        btnSave.Focus()
    End Sub

    Protected Sub rbtOpen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtOpen.CheckedChanged
        btnSave.Focus()
    End Sub

End Class
