Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls

Partial Class Users


    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One connection object is shared by every handler on this page. Each database step sets its
    ''' connection string, opens it and closes it before calling Bind_User_Record, because that
    ''' method opens the same object again and Open fails on a connection that is already open.
    ''' </summary>
    Dim Connection As New SqlConnection
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing or empty user_id compares equal to "" in Visual Basic, so any request without
        ' a logged-in user is sent to the login page before anything else runs.
        If Session("user_id") = "" Then
            Response.Redirect("Login.aspx")
        Else

                Connection.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
                ' The grid is loaded from the database only on the first request. Postbacks keep
                ' the grid from view state until an event handler rebinds it.
                If Not IsPostBack Then
                    Bind_User_Record()
                    ' The footer row holds the controls for adding a user. It stays hidden until
                    ' btnAddUser_Click shows it for a type "a" user.
                    gdv_user.FooterRow.Visible = False
                End If

            End If

    End Sub

    ''' <summary>
    ''' Reloads every user_master row into the grid. The edit, cancel, delete and insert handlers
    ''' call it after changing the table or EditIndex, so the grid shows both the current data and
    ''' the current edit state.
    ''' </summary>
    Sub Bind_User_Record()

        ' Clears any earlier alert. Error paths in the handlers exit before calling this method,
        ' so their messages survive.
        lbl_alert_message.Text = ""
        Connection.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        Connection.Open()

        Dim SqlQuery As String = "select * from user_master"
        Dim DA As New SqlDataAdapter(SqlQuery, Connection)
        Dim DS As New DataSet()

        ' The Finally block closes the connection even if Fill throws. The exception still
        ' propagates to the caller.
        Try
            DA.Fill(DS, "user_master")
        Finally
            Connection.Close()
        End Try
        If DS.Tables(0).Rows.Count > 0 Then

            gdv_user.DataSource = DS
            gdv_user.DataBind()
        Else

            ' With an empty table, one blank row is added so the grid still renders a row, and
            ' with it the footer used for inserts. That row's cells are then cleared so it shows
            ' no values.
            DS.Tables(0).Rows.Add(DS.Tables(0).NewRow())
            gdv_user.DataSource = DS
            gdv_user.DataBind()
            gdv_user.Rows(0).Cells.Clear()
        End If
        Connection.Close()
    End Sub


    Protected Sub gdv_user_RowEditing(ByVal sender As Object, ByVal e As GridViewEditEventArgs) Handles gdv_user.RowEditing
        ' Only a session user_type of "a" may put a row into edit mode. Other users get a message,
        ' and the grid is left unchanged.
        If Session("user_type") = "a" Then
            ' The insert footer is hidden while a row is being edited.
            gdv_user.ShowFooter = False
            gdv_user.EditIndex = e.NewEditIndex
            Bind_User_Record()
        Else
            lbl_alert_message.Text = "You are not authorized !"
        End If

    End Sub

    Protected Sub gdv_user_RowUpdating(ByVal sender As Object, ByVal e As GridViewUpdateEventArgs) Handles gdv_user.RowUpdating
        ' Edited values are read by position: cell N is column N, and Controls(1) is the second
        ' control in that cell. For example, Cells(0) holds the id Label and Cells(3) holds the
        ' user type DropDownList.
        Dim id As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(0).Controls(1), Label).Text
        Dim userid As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(1).Controls(1), TextBox).Text
        Dim password As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(2).Controls(1), TextBox).Text
        Dim user_type As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(3).Controls(1), DropDownList).SelectedValue
        Dim fname As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(4).Controls(1), TextBox).Text
        Dim lname As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(5).Controls(1), TextBox).Text
        Dim email As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(6).Controls(1), TextBox).Text
        ' Only the user ID and password are required; names and email may be empty. On a missing
        ' field, focus moves to it and the row stays in edit mode.
        If userid.Length = 0 Then
            lbl_alert_message.Text = "Please enter user ID !"
            gdv_user.Rows(e.RowIndex).Cells(1).Controls(1).Focus()
        ElseIf password.Length = 0 Then
            lbl_alert_message.Text = "Please enter user password ! "
            gdv_user.Rows(e.RowIndex).Cells(2).Controls(1).Focus()
        Else

            Dim Update_Query As New SqlCommand("UPDATE user_master SET UserID = @UserID,UPassword = @UPassword , UserFirstName = @UserFirstName ,UserLastName = @UserLastName,UserEmailid = @UserEmailid ,user_type = @user_type  WHERE id = @id", Connection)
            Update_Query.Parameters.AddWithValue("@UserID", userid)
            Update_Query.Parameters.AddWithValue("@UPassword", password)
            Update_Query.Parameters.AddWithValue("@UserFirstName", fname)
            Update_Query.Parameters.AddWithValue("@UserLastName", lname)
            Update_Query.Parameters.AddWithValue("@UserEmailid", email)
            Update_Query.Parameters.AddWithValue("@user_type", user_type)
            Update_Query.Parameters.AddWithValue("@id", id)

            Connection.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
            Connection.Open()
            Try
                Update_Query.ExecuteNonQuery()
            Catch ex As Exception

                ' On failure, the grid is not rebound and EditIndex is unchanged, so the typed
                ' values stay on screen to retry.
                lbl_alert_message.Text = "There is some problem in connecting the database. Please try again later. "
                Connection.Close()
                Exit Sub
            End Try
            Connection.Close()
            ' Setting EditIndex to -1 before rebinding shows the saved row as read-only again.
            gdv_user.EditIndex = -1
            Bind_User_Record()
        End If

    End Sub

    Protected Sub gdv_user_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles gdv_user.RowDeleting

        If Session("user_type") = "a" Then

            ' Any row open for editing is dropped, so the rebind after the delete shows every row
            ' read-only.
            gdv_user.EditIndex = -1
            Dim id As String = DirectCast(gdv_user.Rows(e.RowIndex).Cells(0).Controls(1), Label).Text

            Dim Delete_Query As New SqlCommand("delete from user_master  WHERE id = @id", Connection)
            Delete_Query.Parameters.AddWithValue("@id", id)
            Connection.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
            Connection.Open()
            Try
                Delete_Query.ExecuteNonQuery()
            Catch ex As Exception

                lbl_alert_message.Text = "There is some problem in connecting the database. Please try again later. "
                Connection.Close()
                Exit Sub
            End Try
            Connection.Close()

            Bind_User_Record()
        Else
            lbl_alert_message.Text = "You are not authorized !"
        End If

    End Sub

    Protected Sub gdv_user_RowCancelingEdit(ByVal sender As Object, ByVal e As GridViewCancelEditEventArgs) Handles gdv_user.RowCancelingEdit

        ' Leaves edit mode and rebinds, which discards the values typed into the row.
        gdv_user.EditIndex = -1
        Bind_User_Record()

    End Sub

    Protected Sub gdv_user_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gdv_user.RowCommand

        ' The logged-in user's id is converted to Integer here. Later it is written as text into
        ' Createdby for a new user.
        Dim userid_loggedin As Integer = Session("user_id")
        ' Only the "Insert" command is handled here. Other row commands pass through without
        ' effect.
        If e.CommandName = "Insert" Then
            gdv_user.EditIndex = -1
            ' Footer controls are found by ID, unlike the update path, which reads cells by
            ' position.
            Dim newpassword As String = (DirectCast(gdv_user.FooterRow.FindControl("txt_newpassword"), TextBox)).Text
            Dim newuserid As String = (DirectCast(gdv_user.FooterRow.FindControl("txt_newuserid"), TextBox)).Text
            Dim user_type As String = DirectCast(gdv_user.FooterRow.FindControl("ddlNew_utype"), DropDownList).SelectedValue
            Dim fname As String = (DirectCast(gdv_user.FooterRow.FindControl("txt_newfname"), TextBox)).Text
            Dim lname As String = (DirectCast(gdv_user.FooterRow.FindControl("txt_newlastname"), TextBox)).Text
            Dim email As String = (DirectCast(gdv_user.FooterRow.FindControl("txt_newemail"), TextBox)).Text
            ' As with updates, only the user ID and password must be filled in. The handler exits
            ' early so no insert is attempted.
            If newuserid.Length = 0 Then
                lbl_alert_message.Text = "Please enter user ID !"
                gdv_user.FooterRow.FindControl("txt_newuserid").Focus()
                Exit Sub
            ElseIf newpassword.Length = 0 Then
                lbl_alert_message.Text = "Please enter password ! "
                gdv_user.FooterRow.FindControl("txt_newpassword").Focus()
                Exit Sub
            Else


                Dim Insert_Query As New SqlCommand("INSERT INTO user_master (UserID,uPassword , UserFirstName,UserLastName ,UserEmailid ,User_type,Createdby ) VALUES ( @UserID, @uPassword,  @UserFirstName, @UserLastName, @UserEmailid,  @User_type,@Createdby)", Connection)
                Insert_Query.Parameters.AddWithValue("@UserID", newuserid)
                Insert_Query.Parameters.AddWithValue("@uPassword", newpassword)
                Insert_Query.Parameters.AddWithValue("@UserFirstName", fname)
                Insert_Query.Parameters.AddWithValue("@UserLastName", lname)
                Insert_Query.Parameters.AddWithValue("@UserEmailid", email)
                Insert_Query.Parameters.AddWithValue("@User_type", user_type)
                Insert_Query.Parameters.AddWithValue("@Createdby", CStr(userid_loggedin))

                Connection.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
                Connection.Open()
                Try
                    Insert_Query.ExecuteNonQuery()
                Catch ex As Exception

                    lbl_alert_message.Text = "There is some problem in connecting the database. Please try again later. "
                    Connection.Close()
                    Exit Sub
                End Try
                Connection.Close()
                Bind_User_Record()
                ' After a successful insert the footer is hidden again. Adding another user needs
                ' another click on Add User.
                gdv_user.FooterRow.Visible = False
            End If
        End If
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
    Protected Sub btnAddUser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddUser.Click

        If Session("user_type") = "a" Then
            ' Reveals the footer insert row for type "a" users. Other users only get a message.
            gdv_user.FooterRow.Visible = True
        Else
            lbl_alert_message.Text = "You are not authorized !"
        End If

    End Sub


    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkLogout.Click


        ' Abandoning the session removes user_id, so the check in Page_Load sends later requests
        ' back to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub
End Class
