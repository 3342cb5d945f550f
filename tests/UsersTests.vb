''' <summary>
''' AddUser opens Users.aspx, clicks btnAddUser to show the insert row, then submits btnInsert with
''' the new user's fields, whose full posted names come from b.Field. The tests check that the list
''' shows admin without an insert row, and that a missing id or password is refused with its own
''' message. An added user of type "u" is listed as User, created by id 1, and can sign in. Edit can
''' be cancelled, refuses an empty id and stores a rename. Delete removes the row. Each test uses
''' its own clerk account, and a type "u" user gets "You are not authorized !" on add, edit and
''' delete while the admin row remains.
''' </summary>
Public Class UsersTests

    Shared Function AddUser(b As Browser, user As String, password As String, type As String) As Browser
        b.Get("Users.aspx").Submit("btnAddUser")
        Return b.Submit(b.Field("btnInsert"), (b.Field("txt_newuserid"), user), (b.Field("txt_newpassword"), password),
                        (b.Field("ddlNew_utype"), type), (b.Field("txt_newfname"), "New"), (b.Field("txt_newlastname"), "Person"),
                        (b.Field("txt_newemail"), user & "@example.org"))
    End Function

    <Fact>
    Sub ListsTheUsers()
        Dim b = Browser.SignedIn().Get("Users.aspx")
        Assert.Contains(">admin<", b.Row("lbl_userid"))
        Assert.DoesNotContain("txt_newuserid", b.Html)
    End Sub

    <Fact>
    Sub AdministratorAddsUserWhoCanThenSignIn()
        Dim b = Browser.SignedIn().Get("Users.aspx").Submit("btnAddUser")
        Assert.Contains("txt_newuserid", b.Html)
        b.Submit(b.Field("btnInsert"), (b.Field("txt_newpassword"), "pw"))
        Assert.Equal("Please enter user ID !", b.Text("lbl_alert_message"))
        b.Submit(b.Field("btnInsert"), (b.Field("txt_newuserid"), "nopassword"))
        Assert.Equal("Please enter password !", b.Text("lbl_alert_message"))

        AddUser(b, "clerk1", "pw1", "u")
        Dim row = b.Row(">clerk1<")
        Assert.Contains(">User<", row)
        Assert.Matches("<td>1</td>", row)   ' Createdby: the signed-in administrator, id 1
        Assert.DoesNotContain("txt_newuserid", b.Html)
        Browser.SignedIn("clerk1", "pw1")
    End Sub

    <Fact>
    Sub AdministratorEditsAndCancels()
        Dim b = AddUser(Browser.SignedIn(), "clerk2", "pw2", "u")
        b.ClickLink(">clerk2<", "lnkEdit").ClickLink("txt_userid", "lnkCancel")
        Assert.DoesNotContain("txt_userid", b.Html)

        b.ClickLink(">clerk2<", "lnkEdit").ClickLink("txt_userid", "lnkUpdate", {(b.Field("txt_userid"), "")})
        Assert.Equal("Please enter user ID !", b.Text("lbl_alert_message"))
        b.ClickLink("txt_userid", "lnkUpdate", {(b.Field("txt_userid"), "clerk2b"), (b.Field("txt_password"), "pw2b"), (b.Field("txt_fname"), "Renamed")})
        Assert.Contains(">Renamed<", b.Row(">clerk2b<"))
        Browser.SignedIn("clerk2b", "pw2b")
    End Sub

    <Fact>
    Sub AdministratorDeletesUser()
        Dim b = AddUser(Browser.SignedIn(), "clerk3", "pw3", "u")
        b.ClickLink(">clerk3<", "lnkDelete")
        Assert.Null(b.Row(">clerk3<"))
    End Sub

    <Fact>
    Sub OtherUsersAreNotAuthorized()
        AddUser(Browser.SignedIn(), "clerk4", "pw4", "u")
        Dim b = Browser.SignedIn("clerk4", "pw4").Get("Users.aspx")
        b.Submit("btnAddUser")
        Assert.Equal("You are not authorized !", b.Text("lbl_alert_message"))
        Assert.DoesNotContain("txt_newuserid", b.Html)
        b.ClickLink(">admin<", "lnkEdit")
        Assert.Equal("You are not authorized !", b.Text("lbl_alert_message"))
        Assert.DoesNotContain("txt_userid", b.Html)
        b.ClickLink(">admin<", "lnkDelete")
        Assert.Equal("You are not authorized !", b.Text("lbl_alert_message"))
        Assert.NotNull(b.Row(">admin<"))
    End Sub

End Class
