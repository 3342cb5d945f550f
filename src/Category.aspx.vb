' Manages event categories: it lists active rows of event_category in grdCategory by
' display_order, adds new ones from the grid's footer row, runs a stored procedure when a row is
' updated and deletes through a modal popup. Each request without a session user_id is sent to
' Login.aspx. Page_Load sets the connection string on the shared Conn field, and each handler then
' opens and closes Conn around its own command and calls Bind_Category_data to refresh the grid.
' When no active category exists, a "General" row is inserted first so the grid has at least that
' row.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports AjaxControlToolkit

Partial Public Class CategoryPage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by every handler; it has no connection string until Page_Load passes the session
    ''' check, so handlers that run after Page_Load find it ready.
    ''' </summary>
    Dim Conn As New SqlConnection
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session value is Nothing, and in Visual Basic Nothing = "" is True, so an
        ' absent user_id also redirects.
        If Session("user_id") = "" Then
            Response.Redirect("Login.aspx")
            Exit Sub
        Else
            Conn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
            If Not Page.IsPostBack Then
                Bind_Category_data()
                ' The footer is hidden only when binding reported no error, because after a failed
                ' fill the grid is not bound and FooterRow has nothing to hide.
                If lblMessage.Text = "" Then
                    grdCategory.FooterRow.Visible = False
                End If

            End If
        End If

        ' Runs on every request, postbacks included, so the modal's delete button keeps its
        ' client-side handler, which receives the button's UniqueID.
        btnModalDelete.OnClientClick = String.Format("fnClickDelete('{0}','{1}')", btnModalDelete.UniqueID, "")

    End Sub

    Protected Sub btnEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEvent.Click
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

    ''' <summary>
    ''' Clears the message, loads active categories and binds them. If the table returns no rows, it
    ''' inserts a default category and calls itself again. A failed insert exits with the message
    ''' set, which ends the recursion.
    ''' </summary>
    Protected Sub Bind_Category_data()
        lblMessage.Text = ""
        Dim Ds_Category As New DataSet
        Dim strSQL As String = "SELECT * FROM event_category WHERE status='True' ORDER BY display_order"
        Dim Da_Category As New SqlDataAdapter(strSQL, Conn)
        Try
            Da_Category.Fill(Ds_Category)
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        End Try

        If Ds_Category.Tables(0).Rows.Count > 0 Then
            grdCategory.DataSource = Ds_Category
            grdCategory.DataBind()

            If grdCategory.Rows.Count > 0 Then
                ' The first row, lowest display_order, has its btnarrow control hidden.
                grdCategory.Rows(0).Cells(0).FindControl("btnarrow").Visible = False
            End If

            For Each Rows As GridViewRow In grdCategory.Rows
                If Rows.FindControl("delHyperLnk").Visible = True Then
                    Dim CatTitle As String = CType(Rows.FindControl("txtCatTitle"), TextBox).Text.ToString
                    ' The comparison ignores case, so "General", "GENERAL" and "general" all lose
                    ' their delete link.
                    If CatTitle.ToLower = "general" Then
                        Rows.FindControl("delHyperLnk").Visible = False
                    End If
                End If
            Next

            grdCategory.FooterRow.Visible = False
        Else
            Conn.Open()
            ' The default row takes display_order 1, so a later add computes 1 + 1 = 2.
            Dim ins As New SqlCommand("INSERT INTO event_category(display_order,category_text,status) VALUES (1 ,'General','True')", Conn)
            Try
                ins.ExecuteNonQuery()
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            Finally
                Conn.Close()
            End Try
            Me.Bind_Category_data()
        End If

    End Sub

    Protected Sub btnAddCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCategory.Click
        grdCategory.FooterRow.Visible = True
        ' The footer row holds the add form; it is shown and its title box focused.
        grdCategory.FooterRow.FindControl("txtCatTitle").Focus()
    End Sub

    Protected Sub grdCategory_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdCategory.RowCommand
        lblMessage.Text = ""
        If e.CommandName = "AddNew" Then
            Dim txtCatTitle As TextBox
            txtCatTitle = DirectCast(grdCategory.FooterRow.FindControl("txtCatTitle"), TextBox)
            If txtCatTitle.Text = "" Then
                lblMessage.Text = "* Category title can not be blank!"
                Exit Sub
            End If

            Dim ds_order As New DataSet
            ' Only active rows count toward the maximum, so inactive rows do not raise the next
            ' order.
            Dim strSQL As String = "SELECT MAX(display_order) FROM event_category where status = 'True'"
            Dim da_order As New SqlDataAdapter(strSQL, Conn)
            Try
                da_order.Fill(ds_order)
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            Finally
                Conn.Close()
            End Try


            ' The maximum is converted through its string form; for example, a maximum of 4 gives
            ' the new row display_order 5 in the insert below.
            Dim Disp_Order As Integer = ds_order.Tables(0).Rows(0).Item(0).ToString()
            ' Closing first guarantees Open does not fail on an already open connection.
            Conn.Close()
            Conn.Open()
            Dim ins As New SqlCommand("INSERT INTO event_category(display_order,category_text,status) VALUES (@DisplayOrder, @CategoryText,'True')", Conn)
            ins.Parameters.AddWithValue("@DisplayOrder", Disp_Order + 1)
            ins.Parameters.AddWithValue("@CategoryText", txtCatTitle.Text.Trim())
            Try
                ins.ExecuteNonQuery()
            Catch ex As Exception
                lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
                Exit Sub
            Finally
                Conn.Close()
            End Try
            Me.Bind_Category_data()

        End If

    End Sub

    Protected Sub grdCategory_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles grdCategory.RowUpdating
        lblMessage.Text = ""
        ' The first data key is the category id; its string form is converted implicitly to
        ' Integer.
        Dim CatID As Integer = grdCategory.DataKeys(e.RowIndex).Values(0).ToString().Trim()
        Dim upd As New SqlCommand("SP_UPDATE_DISPLAYORDER", Conn)
        upd.CommandType = CommandType.StoredProcedure
        upd.Parameters.AddWithValue("@CatID", CatID)
        Conn.Open()
        Try
            upd.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        Finally
            Conn.Close()
        End Try

        ' Leaves edit mode before rebinding so no row stays in its editing template.
        grdCategory.EditIndex = -1
        Me.Bind_Category_data()
    End Sub


    Protected Sub grdCategory_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdCategory.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim delHyperLnk As HyperLink = CType(e.Row.FindControl("delHyperLnk"), HyperLink)
            ' The first two data key values of the row are passed to ShowMyModalPopup;
            ' JavaScriptStringEncode keeps quotes in either value from ending the string literals
            ' early.
            delHyperLnk.Attributes.Add("onclick", "ShowMyModalPopup('" & HttpUtility.JavaScriptStringEncode(Convert.ToString(grdCategory.DataKeys(e.Row.RowIndex).Values(0))) & "','" & HttpUtility.JavaScriptStringEncode(Convert.ToString(grdCategory.DataKeys(e.Row.RowIndex).Values(1))) & "')")
        End If

    End Sub

    Protected Sub btnModalDelete_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnModalDelete.Click
        lblMessage.Text = ""

        ' The id comes from the hidden field hdnCatId; a blank or non-numeric value throws on the
        ' implicit Integer conversion before the command runs.
        Dim delID As Integer = hdnCatId.Value.Trim()
        Dim del As New SqlCommand("SP_DELETE_CATEGORY", Conn)
        del.CommandType = CommandType.StoredProcedure
        del.Parameters.AddWithValue("@CatID", delID)
        Conn.Open()
        Try
            del.ExecuteNonQuery()
        Catch ex As Exception
            lblMessage.Text = "There is some problem in connecting the database. Please try again later. "
            Exit Sub
        Finally
            Conn.Close()
        End Try

        Me.Bind_Category_data()

    End Sub
    ''' <summary>
    ''' Builds an insert-state row of four empty cells and places it at index 1 of the grid's inner
    ''' table, just below the header; Controls(0) exists only after the grid has been bound.
    ''' </summary>
    Protected Sub AddGridTopRow()
        Dim row As New GridViewRow(-1, -1, DataControlRowType.DataRow, DataControlRowState.Insert)

        Dim cell1 As New TableCell
        Dim cell2 As New TableCell
        Dim cell3 As New TableCell
        Dim cell4 As New TableCell
        Dim catTitle As New TextBox
        catTitle.Width = 310
        Dim addBtn As New ImageButton
        addBtn.CommandName = "AddNew"
        addBtn.ImageUrl = "~/images/btnAdd.gif"
        row.Cells.Add(cell1)
        row.Cells.Add(cell2)
        row.Cells.Add(cell3)
        row.Cells.Add(cell4)
        grdCategory.Controls(0).Controls.AddAt(1, row)
    End Sub

    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click
        ' Abandoning the session clears user_id, so the next request fails the Page_Load check.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub
End Class
