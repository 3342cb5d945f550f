Imports System.Web
Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.Configuration

Public Class showEventLogo
    Implements System.Web.IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim cnn As SqlConnection = New SqlConnection()

        cnn.ConnectionString = ConfigurationManager.ConnectionStrings("CalendarConnStr").ConnectionString
        cnn.Open()
        Dim rdr As SqlDataReader

        Dim selcmd As String = "Select event_graphics from event_logo where event_logo_id=@ImageId"
        Dim cmd As New SqlCommand(selcmd, cnn)
        cmd.Parameters.Add("@ImageId", SqlDbType.Int).Value = context.Request.QueryString("id")
        cmd.Prepare()

        ' execute command
        rdr = cmd.ExecuteReader()
        rdr.Read()
        Dim bytes As Byte() = rdr("event_graphics")
        context.Response.ContentType = "image/*"
        context.Response.BinaryWrite(bytes)


    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
