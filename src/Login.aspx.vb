Imports System.Data.SqlClient

Partial Public Class Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Conn is a page field, and ASP.NET builds a new page for each request, so its connection
    ''' string is set again on every click before Open.
    ''' </summary>
    Dim Conn As New SqlConnection
    Dim errmsg As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtUserName.Focus()
    End Sub

    Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim strSQL As String = ""
        ' Lengths are taken after Trim, so whitespace-only input counts as blank; the both-empty
        ' case is tested first so its message names both fields.
        If txtUserName.Text.Trim.Length = 0 And txtPassword.Text.Trim.Length = 0 Then
            lbl_alert_message.Text = "* User Id and password cannot be blank!"
            txtUserName.Focus()
        ElseIf txtUserName.Text.Trim.Length = 0 Then
            lbl_alert_message.Text = "* User Id cannot be blank!"
            txtUserName.Focus()
        ElseIf txtPassword.Text.Trim.Length = 0 Then
            lbl_alert_message.Text = "* Password cannot be blank!"
            txtPassword.Focus()
        Else

            Conn.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
            Conn.Open()

            ' The user id and the trimmed password are bound as parameters, so a row comes back
            ' only when both match.
            strSQL = "SELECT id,Userid,upassword,user_type From user_master Where Userid=@Userid  and upassword=@upassword"
            Dim Ada As New SqlDataAdapter(strSQL, Conn)
            Ada.SelectCommand.Parameters.AddWithValue("@Userid", txtUserName.Text.Trim)
            Ada.SelectCommand.Parameters.AddWithValue("@upassword", txtPassword.Text.Trim)
            Dim ds As New DataSet
            ' Finally closes the connection even when Fill throws; the exception still reaches the
            ' caller.
            Try
                Ada.Fill(ds, "User")
            Finally
                Conn.Close()
            End Try
            ' Tables(0) is the "User" table that Fill created, and zero rows means no matching
            ' pair.
            If ds.Tables(0).Rows.Count = 0 Then
                lbl_alert_message.Text = "* No such user exist."
            Else
                ' Only the first row is read, and its id and user_type are kept in session as
                ' strings.
                Session("user_id") = ds.Tables(0).Rows(0).Item("id").ToString
                Session("user_type") = ds.Tables(0).Rows(0).Item("user_type").ToString
                Conn.Close()
                ' Redirect with one argument ends the response here, so a successful login never
                ' reaches the close below.
                Response.Redirect("Event.aspx")
            End If
            Conn.Close()
        End If

    End Sub
End Class
