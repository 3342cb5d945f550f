Imports System.Text.RegularExpressions

Public Class CategoryTests

    ' Titles carry this run's mark, so that a database kept from an earlier run can't mix in.
    Shared ReadOnly Run As String = Guid.NewGuid().ToString("N").Substring(0, 6)

    ''' <summary>
    ''' Only inputs whose tag has readonly after the value and txtCatTitle after that count. An
    ''' editable title box is therefore left out of the list.
    ''' </summary>
    Shared Function Titles(b As Browser) As List(Of String)
        Return Regex.Matches(b.Html, "<input[^>]*value=""([^""]*)""[^>]*readonly[^>]*txtCatTitle").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Shared Function Add(b As Browser, title As String) As Browser
        b.Submit("btnAddCategory")
        ' Field finds the new row's title box by its id ending in txtCatTitle_-1. "_-1" is then
        ' cut from that field's name, and the title is posted under the shortened name.
        Return b.Submit(b.Field("btnAddNew"), (b.Field("txtCatTitle_-1").Replace("_-1", ""), title))
    End Function

    <Fact>
    Sub ListsActiveCategoriesInOrderWithGeneralFirst()
        Dim b = Browser.SignedIn().Get("Category.aspx")
        Assert.Contains("General", Titles(b))
        ' The General row must offer no delete link.
        Assert.DoesNotContain("delHyperLnk", b.Row("value=""General"""))
        ' every row but the first has its arrow
        Assert.Equal(Titles(b).Count - 1, Regex.Matches(b.Html, "id=""[^""]*btnarrow").Count)
        ' Row returns the first table row holding the text, so this checks the top category row,
        ' the one without an arrow.
        Assert.DoesNotContain("btnarrow", b.Row("txtCatTitle"))
        Assert.DoesNotContain("btnAddNew", b.Html)
    End Sub

    <Fact>
    Sub AddsAfterTheHighestOrderAndRefusesBlank()
        Dim b = Browser.SignedIn().Get("Category.aspx").Submit("btnAddCategory")
        Assert.Contains("btnAddNew", b.Html)
        ' Adding with an empty title must be refused with the message checked next.
        b.Submit(b.Field("btnAddNew"))
        Assert.Equal("* Category title can not be blank!", b.Text("lblMessage"))
        Add(b, "Concerts " & Run)
        Add(b, "Theatre " & Run)
        Dim titles = CategoryTests.Titles(b)
        ' The two new titles must come last, in the order they were added.
        Assert.Equal({"Concerts " & Run, "Theatre " & Run}, titles.Skip(titles.Count - 2))
        Assert.Contains("btnarrow", b.Row("value=""Theatre " & Run & """"))
    End Sub

    <Fact>
    Sub ArrowMovesCategoryOneUp()
        Dim b = Add(Add(Browser.SignedIn().Get("Category.aspx"), "Lectures " & Run), "Films " & Run)
        b.ClickLink("value=""Films " & Run & """", "btnarrow")
        Dim titles = CategoryTests.Titles(b)
        ' Films followed Lectures, so after one arrow click it must sit just above it.
        Assert.Equal(titles.IndexOf("Lectures " & Run) - 1, titles.IndexOf("Films " & Run))
    End Sub

    <Fact>
    Sub DeleteThroughThePopupTakesTheCategoryOut()
        Dim b = Add(Browser.SignedIn().Get("Category.aspx"), "Workshops " & Run)
        Dim popup = Regex.Match(b.Row("value=""Workshops " & Run & """"), "ShowMyModalPopup\(&#39;(\d+)&#39;,&#39;Workshops " & Run & "&#39;\)")
        Assert.True(popup.Success)
        Assert.Contains("fnClickDelete(&#39;btnModalDelete&#39;", b.Html)
        ' The category id from the row's ShowMyModalPopup call goes into hdnCatId, then the
        ' popup's delete button is raised as a postback.
        b.PostBack("btnModalDelete", changes:={("hdnCatId", popup.Groups(1).Value)})
        Assert.DoesNotContain("Workshops " & Run, Titles(b))
        Assert.Equal("", b.Text("lblMessage"))
    End Sub

End Class
