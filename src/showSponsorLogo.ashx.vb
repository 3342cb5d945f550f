Imports System.Web
Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.Configuration

Public Class showSponsorLogo
    Implements System.Web.IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim cnn As SqlConnection = New SqlConnection()

        cnn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        cnn.Open()
        Dim rdr As SqlDataReader = Nothing
        Try
            Dim selcmd As String = "Select sponsor_graphics from event_sponsors_logo where sponsors_id=@ImageId"
            Dim cmd As New SqlCommand(selcmd, cnn)
            ' The id from the query string is passed as an Int parameter rather than inserted into
            ' the SQL text.
            cmd.Parameters.Add("@ImageId", SqlDbType.Int).Value = context.Request.QueryString("id")
            cmd.Prepare()

            ' execute command
            rdr = cmd.ExecuteReader()
            ' No row for the id, or a row without an image, is answered as not found.
            If Not rdr.Read() OrElse IsDBNull(rdr("sponsor_graphics")) Then
                context.Response.StatusCode = 404
                Exit Sub
            End If
            Dim bytes As Byte() = rdr("sponsor_graphics")
            ' Sends a generic image content type, because no format information is read with the
            ' stored bytes.
            context.Response.ContentType = "image/*"
            context.Response.BinaryWrite(bytes)
        Finally
            ' Closes the reader and the connection on every path, including the 404 early exit,
            ' since Exit Sub still runs the Finally block.
            If rdr IsNot Nothing Then rdr.Close()
            cnn.Close()
        End Try
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False means ASP.NET creates a new handler instance instead of reusing this one.
            Return False
        End Get
    End Property

End Class
