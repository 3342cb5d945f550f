''' <summary>
''' SignIn opens Login.aspx in a new Browser with no session and submits the user and password, and
''' each test checks where it lands. "admin"/"admin" reaches Event.aspx and stays there on a second
''' Get. Blank or unknown pairs stay on Login.aspx with a message that depends on which field is
''' blank, and a password of spaces counts as blank. A signed-out visit to Event.aspx is sent to
''' Login.aspx.
''' </summary>
Public Class LoginTests

    Function SignIn(user As String, password As String) As Browser
        Return New Browser().Get("Login.aspx").Submit("btnLogin", ("txtUserName", user), ("txtPassword", password))
    End Function

    <Fact>
    Sub RightPairOpensTheEventList()
        Dim b = SignIn("admin", "admin")
        Assert.Equal("Event.aspx", b.Path)
        ' the session now holds the user: the list stays open on a second visit
        Assert.Equal("Event.aspx", b.Get("Event.aspx").Path)
    End Sub

    <Theory>
    <InlineData("", "", "* User Id and password cannot be blank!")>
    <InlineData("", "admin", "* User Id cannot be blank!")>
    <InlineData("admin", "  ", "* Password cannot be blank!")>
    <InlineData("admin", "wrong", "* No such user exist.")>
    Sub WrongOrBlankInputIsRefused(user As String, password As String, message As String)
        Dim b = SignIn(user, password)
        Assert.Equal("Login.aspx", b.Path)
        Assert.Equal(message, b.Text("lbl_alert_message"))
    End Sub

    <Fact>
    Sub SignedOutVisitorIsSentToLogin()
        Assert.Equal("Login.aspx", New Browser().Get("Event.aspx").Path)
    End Sub

End Class
