Imports System.Text.RegularExpressions

Public Class ClosedDatesTests

    ''' <summary>
    ''' Posts back with the weekday radio as the event target and puts that radio's id into the
    ''' "weekday" field, so the page switches to showing that weekday's stored open or closed state,
    ''' message and ranges.
    ''' </summary>
    Shared Function Choose(b As Browser, weekday As String) As Browser
        Return b.PostBack(weekday, changes:={("weekday", weekday)})
    End Function

    ''' <summary>
    ''' Selects the weekday first and then saves it as closed, with rbtClosed checked in the
    ''' "openclosed" group and the given message.
    ''' </summary>
    Shared Function SaveClosing(b As Browser, weekday As String, message As String) As Browser
        Return Choose(b, weekday).Submit("btnSave", ("openclosed", "rbtClosed"), ("txtClosedMsg", message))
    End Function

    ''' <summary>
    ''' Selects the weekday first and then saves it as open, with rbtOpen checked and no message
    ''' sent.
    ''' </summary>
    Shared Function SaveOpen(b As Browser, weekday As String) As Browser
        Return Choose(b, weekday).Submit("btnSave", ("openclosed", "rbtOpen"))
    End Function

    ''' <summary>
    ''' Matches only when the input's id attribute comes first and checked="checked" follows inside
    ''' the same tag, because [^&gt;]* cannot run past the end of the tag.
    ''' </summary>
    Shared Function Checked(b As Browser, id As String) As Boolean
        Return Regex.IsMatch(b.Html, "<input id=""" & id & """[^>]*checked=""checked""")
    End Function

    ''' <summary>
    ''' Gives the six combo fields of the entry row, start date first and then end date, in the pair
    ''' form that Submit takes.
    ''' </summary>
    Shared Function Range(month As String, day As String, year As String, month2 As String, day2 As String, year2 As String) As (String, String)()
        Return {("cboStartMonth", month), ("cboStartDay", day), ("cboStartYear", year), ("cboEndMonth", month2), ("cboEndDay", day2), ("cboEndYear", year2)}
    End Function

    ''' <summary>
    ''' Counts the delete buttons in grdClosingDays, one per listed range row, so a page with no
    ''' grid counts 0.
    ''' </summary>
    Shared Function RangeRows(b As Browser) As Integer
        Return Regex.Matches(b.Html, "grdClosingDays\$ctl\d+\$btnGrdDeleteDtRange").Count
    End Function

    <Fact>
    Sub FirstLoadSelectsEarliestClosedWeekday()
        Dim b = Browser.SignedIn().Get("ClosedDates.aspx")
        SaveOpen(b, "rbtSunday")
        SaveOpen(b, "rbtMonday")
        SaveClosing(b, "rbtTuesday", "Closed on Tuesdays")
        ' A plain Get starts a fresh page load, so the selection shown comes from stored data and
        ' not from the post-back state.
        b.Get("ClosedDates.aspx")
        Assert.True(Checked(b, "rbtTuesday"))
        Assert.True(Checked(b, "rbtClosed"))
        Assert.Equal("Closed on Tuesdays", b.InputValue("txtClosedMsg"))
        Assert.Contains("Closed Every Tuesday", b.Html)
    End Sub

    <Fact>
    Sub ChoosingWeekdayShowsItsClosingAndRanges()
        ' Saving Thursdays open first clears any closing and ranges left by earlier runs, so the
        ' single-row count below starts from nothing.
        Dim b = SaveOpen(Browser.SignedIn().Get("ClosedDates.aspx"), "rbtThursdays")
        SaveClosing(b, "rbtThursdays", "Late opening")
        ' Add Another Date opens the entry row, and the Save that follows stores the May 1–2, 2030
        ' range for Thursdays.
        b.Submit("btnAddAnotherDate")
        b.Submit("btnSave", Range("May", "1", "2030", "May", "2", "2030"))
        ' After switching to another weekday, the form must show that day's own state and not the
        ' Thursday closing still on the form.
        SaveOpen(b, "rbtSatardays")
        Assert.True(Checked(b, "rbtOpen"))
        ' A missing message input is counted as empty.
        Assert.Equal("", If(b.InputValue("txtClosedMsg"), ""))
        Assert.Equal(0, RangeRows(b))
        Choose(b, "rbtThursdays")
        Assert.True(Checked(b, "rbtClosed"))
        Assert.Equal("Late opening", b.InputValue("txtClosedMsg"))
        Assert.Equal(1, RangeRows(b))
    End Sub

    <Fact>
    Sub SaveClosedStoresMessageAndCheckedRanges()
        Dim b = SaveOpen(Browser.SignedIn().Get("ClosedDates.aspx"), "rbtWednesday")
        ' Saving a second message for the same weekday replaces the first one instead of adding a
        ' new closing.
        SaveClosing(b, "rbtWednesday", "Cleaning day")
        Assert.Equal("Cleaning day", b.InputValue("txtClosedMsg"))
        SaveClosing(b, "rbtWednesday", "Cleaning")
        Assert.Equal("Cleaning", b.InputValue("txtClosedMsg"))

        b.Submit("btnAddAnotherDate")
        Assert.Contains("cboStartMonth", b.Html)
        ' April 3 is after April 1, so the range is refused. The placeholder texts "Day" and
        ' "Year" in the next attempt make no date, so it is refused too, and neither attempt lists
        ' a row.
        b.Submit("btnSave", Range("April", "3", "2030", "April", "1", "2030"))
        Assert.Equal("* Start date should not be greater than end date!", b.Text("lblMessage"))
        b.Submit("btnSave", Range("April", "Day", "Year", "Month", "Day", "Year"))
        Assert.Equal("* Please enter a valid date!", b.Text("lblMessage"))
        Assert.Equal(0, RangeRows(b))

        ' Add Another with filled combos stores that range and resets the entry row, which is why
        ' cboStartMonth reads "Month" again.
        b.Submit("btnAddAnotherDate", Range("April", "1", "2030", "April", "3", "2030"))
        Assert.Equal(1, RangeRows(b))
        Assert.Equal("Month", b.FormFields()("cboStartMonth"))    ' an empty range row
        ' Changes the end day in the listed row and saves. Choose then reloads the weekday from
        ' the store, so reading "9" shows the edit was kept.
        b.Submit("btnSave", ("grdClosingDays$ctl01$cboEndDay", "9"))
        Assert.Equal("9", Choose(b, "rbtWednesday").FormFields()("grdClosingDays$ctl01$cboEndDay"))
    End Sub

    ''' <summary>
    ''' The first submit opens the entry row. Each month then adds its own range, from the 1st to
    ''' the 2nd of that month in 2030, so "June", "July", "August" give three rows.
    ''' </summary>
    Shared Function AddRanges(b As Browser, ParamArray months As String()) As Browser
        b.Submit("btnAddAnotherDate")
        For Each name In months
            b.Submit("btnAddAnotherDate", Range(name, "1", "2030", name, "2", "2030"))
        Next
        Return b
    End Function

    <Fact>
    Sub RangesDeletedOneOrAllAndOpenRemovesClosingWithRanges()
        Dim b = SaveOpen(Browser.SignedIn().Get("ClosedDates.aspx"), "rbtFridays")
        AddRanges(SaveClosing(b, "rbtFridays", "Friday closing"), "June", "July", "August")
        Assert.Equal(3, RangeRows(b))
        ' Submits the name of the ctl01 row's delete button, found in the page, which takes the
        ' row count from 3 to 2.
        b.Submit(Regex.Match(b.Html, "grdClosingDays\$ctl01\$btnGrdDeleteDtRange").Value)
        Assert.Equal(2, RangeRows(b))

        ' Saving the weekday open removes its closing, and closing it again starts with no ranges.
        SaveOpen(b, "rbtFridays")
        Assert.True(Checked(Choose(b, "rbtFridays"), "rbtOpen"))
        SaveClosing(b, "rbtFridays", "Friday closing")
        Assert.Equal(0, RangeRows(b))     ' the ranges went with the closing

        AddRanges(b, "September", "October")
        ' Clear All removes every range but leaves the closing and its message in place.
        b.Submit("btnClearAllDtranges")
        Assert.Equal(0, RangeRows(b))
        Assert.True(Checked(Choose(b, "rbtFridays"), "rbtClosed"))
        Assert.Equal("Friday closing", b.InputValue("txtClosedMsg"))
    End Sub

    <Fact>
    Sub RangesStayInTheOrderTheyWereAdded()
        Dim b = SaveOpen(Browser.SignedIn().Get("ClosedDates.aspx"), "rbtSatardays")
        ' The final Save lists the ranges in the order they were added: March in the ctl01 row and
        ' July in the ctl02 row.
        AddRanges(SaveClosing(b, "rbtSatardays", "Saturday closing"), "March", "July").Submit("btnSave")
        Assert.Equal({"March", "July"}, {b.FormFields()("grdClosingDays$ctl01$cboStartMonth"), b.FormFields()("grdClosingDays$ctl02$cboStartMonth")})
    End Sub

    <Fact>
    Sub SingleClosedDaysAddedEditedAndDeleted()
        Dim b = Browser.SignedIn().Get("ClosedDates.aspx").Submit("btnAddSingleDay")
        Assert.Contains("cboSingleDayMonth", b.Html)
        ' February 30 is not a date, so the single day is refused.
        b.Submit("btnSave", ("cboSingleDayMonth", "February"), ("cboSingleDayDay", "30"), ("cboSingleDayYear", "2030"))
        Assert.Equal("* Please enter a valid date!", b.Text("lblMessage"))

        ' The random suffix makes the message unique, so the edit check below cannot match a row
        ' stored by an earlier run.
        Dim message = "Stocktaking " & Guid.NewGuid().ToString("N").Substring(0, 6)
        b.Submit("btnAddSingleDay")
        b.Submit("btnSave", ("cboSingleDayMonth", "March"), ("cboSingleDayDay", "3"), ("cboSingleDayYear", "2030"), ("txtSingleDayClosedMsg", message))
        b.Submit("btnAddSingleDay", ("cboSingleDayMonth", "March"), ("cboSingleDayDay", "9"), ("cboSingleDayYear", "2030"))
        ' Collects the name prefix of every row's edit button in page order, so a row's other
        ' fields can be built from its prefix.
        Dim rows = Regex.Matches(b.Html, "name=""(grdAnotherDateRange\$ctl\d+\$)btnGrdEditDtRange""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        ' The asserts below expect this row to be the March 3 entry stored with message.
        Dim row = rows(rows.Count - 2)     ' not the last row
        Assert.Equal("March", b.FormFields()(row & "cboStartMonth"))

        ' The first click puts the row into edit mode: its message is loaded and the caption turns
        ' to "Update >". The second click stores the new day and message and turns the caption
        ' back to "Edit >". A third click opens edit mode again so the stored message can be read.
        b.Submit(row & "btnGrdEditDtRange")
        Assert.Equal(message, b.InputValue("txtSingleDayClosedMsg"))
        Assert.Contains("cboSingleDayMonth", b.Html)     ' the entry lists stay open
        Assert.Equal("Update >", b.InputValue(row & "btnGrdEditDtRange"))
        b.Submit(row & "btnGrdEditDtRange", (row & "cboStartDay", "4"), ("txtSingleDayClosedMsg", message & "!"))
        Assert.Equal("4", b.FormFields()(row & "cboStartDay"))
        Assert.Equal("Edit >", b.InputValue(row & "btnGrdEditDtRange"))
        b.Submit(row & "btnGrdEditDtRange")
        Assert.Equal(message & "!", b.InputValue("txtSingleDayClosedMsg"))

        b.Submit(row & "btnGrdDeleteDtRange")
        ' Counts edit buttons by the closing quote of their name attribute, so deleting one row
        ' leaves one fewer.
        Assert.Equal(rows.Count - 1, Regex.Matches(b.Html, "btnGrdEditDtRange""").Count)
    End Sub

End Class
