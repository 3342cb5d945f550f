Imports System.Text.RegularExpressions

Public Class CategoryTests

    Shared Function Titles(b As Browser) As List(Of String)
        Return Regex.Matches(b.Html, "<input[^>]*value=""([^""]*)""[^>]*readonly[^>]*txtCatTitle").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Shared Function Add(b As Browser, title As String) As Browser
        b.Submit("btnAddCategory")
        Return b.Submit(b.Field("btnAddNew"), (b.Field("txtCatTitle_-1").Replace("_-1", ""), title))
    End Function

    <Fact>
    Sub ListsActiveCategoriesInOrderWithGeneralFirst()
        Dim b = Browser.SignedIn().Get("Category.aspx")
        Assert.Equal("General", Titles(b)(0))
        Dim first = b.Row("value=""General""")
        Assert.DoesNotContain("btnarrow", first)
        Assert.DoesNotContain("delHyperLnk", first)
        Assert.DoesNotContain("btnAddNew", b.Html)
    End Sub

    <Fact>
    Sub AddsAfterTheHighestOrderAndRefusesBlank()
        Dim b = Browser.SignedIn().Get("Category.aspx").Submit("btnAddCategory")
        Assert.Contains("btnAddNew", b.Html)
        b.Submit(b.Field("btnAddNew"))
        Assert.Equal("* Category title can not be blank!", b.Text("lblMessage"))
        Add(b, "Concerts")
        Add(b, "Theatre")
        Dim titles = CategoryTests.Titles(b)
        Assert.Equal({"Concerts", "Theatre"}, titles.Skip(titles.Count - 2))
        Assert.Contains("btnarrow", b.Row("value=""Theatre"""))
    End Sub

    <Fact>
    Sub ArrowMovesCategoryOneUp()
        Dim b = Add(Add(Browser.SignedIn().Get("Category.aspx"), "Lectures"), "Films")
        b.ClickLink("value=""Films""", "btnarrow")
        Dim titles = CategoryTests.Titles(b)
        Assert.Equal(titles.IndexOf("Lectures") - 1, titles.IndexOf("Films"))
    End Sub

    <Fact>
    Sub DeleteThroughThePopupTakesTheCategoryOut()
        Dim b = Add(Browser.SignedIn().Get("Category.aspx"), "Workshops")
        Dim popup = Regex.Match(b.Row("value=""Workshops"""), "ShowMyModalPopup\(&#39;(\d+)&#39;,&#39;Workshops&#39;\)")
        Assert.True(popup.Success)
        Assert.Contains("fnClickDelete(&#39;btnModalDelete&#39;", b.Html)
        b.PostBack("btnModalDelete", changes:={("hdnCatId", popup.Groups(1).Value)})
        Assert.DoesNotContain("Workshops", Titles(b))
        Assert.Equal("", b.Text("lblMessage"))
    End Sub

End Class
