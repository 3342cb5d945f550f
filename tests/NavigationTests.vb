''' <summary>
''' From each of the five pages, a signed-in browser reloads that page before each menu button and
''' lands on the button's page. The logout post-back leads to Login.aspx, and a later Get of the
''' page is sent there too.
''' </summary>
Public Class NavigationTests

    <Theory>
    <InlineData("Users.aspx")>
    <InlineData("Event.aspx")>
    <InlineData("Category.aspx")>
    <InlineData("EventDetail.aspx")>
    <InlineData("ClosedDates.aspx")>
    Sub NavigationAndLogOut(page As String)
        Dim b = Browser.SignedIn().Get(page)
        Assert.Equal("Event.aspx", b.Submit("btnEvent").Path)
        Assert.Equal("Category.aspx", b.Get(page).Submit("btnCategories").Path)
        Assert.Equal("ClosedDates.aspx", b.Get(page).Submit("btnClosedDates").Path)
        Assert.Equal("Users.aspx", b.Get(page).Submit("btnUsers").Path)
        Assert.Equal("Login.aspx", b.Get(page).PostBack("lnkLogout").Path)
        Assert.Equal("Login.aspx", b.Get(page).Path)
    End Sub

End Class
