Imports System.Text.RegularExpressions

Public Class EventTests

    ' Titles carry this run's mark, so that a database kept from an earlier run can't mix in.
    Shared ReadOnly Run As String = Guid.NewGuid().ToString("N").Substring(0, 6)
    Shared ReadOnly SponsorPng As Byte() = Enumerable.Range(0, 9000).Select(Function(i) CByte(i Mod 251)).ToArray()
    Shared ReadOnly EventPng As Byte() = Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 7)).ToArray()

    ''' <summary>"Field=value|Field=value" as form changes.</summary>
    Shared Function Changes(spec As String) As (String, String)()
        ' Splits at "|" and drops empty pieces, so the trailing "|" that Range and Basics add does
        ' no harm. The name ends at the first "=" and the value is everything after it, so
        ' "txtUrlLink=a=b" gives ("txtUrlLink", "a=b").
        Return spec.Split("|"c).Where(Function(p) p <> "").Select(Function(p) (p.Split("="c)(0), p.Substring(p.IndexOf("="c) + 1))).ToArray()
    End Function

    Shared Function Range(prefix As String, month As String, day As String, year As String) As String
        ' Gives three combo fields for the "Start" or "End" prefix, ending in "|" so that specs
        ' can be joined directly.
        Return $"cbo{prefix}Month={month}|cbo{prefix}Day={day}|cbo{prefix}Year={year}|"
    End Function

    ''' <summary>A new event editor, with "General" there to choose.</summary>
    Shared Function NewEditor() As Browser
        Return Browser.SignedIn().Get("Category.aspx").Get("EventDetail.aspx")
    End Function

    Shared Function Basics(b As Browser, title As String) As String
        ' The category combo posts option values, not text, so the value is looked up from the
        ' visible text "General". Every field ends in "|" so that more fields can follow.
        Return $"txtEventTitle={title}|cboCategory={b.OptionValue("cboCategory", "General")}|txtShortDescription=Short text|txtLongDescription=Long text|txtTimeofDay=10 am|"
    End Function

    Shared Function EventId(b As Browser, title As String) As String
        ' Reads the event id from the row's ShowMyModalPopup call, where the quotes appear
        ' HTML-encoded as &#39;. The result is empty if the row has no such call.
        Return Regex.Match(b.Row(title), "ShowMyModalPopup\(&#39;(\d+)&#39;").Groups(1).Value
    End Function

    Shared Function Open(b As Browser, title As String) As Browser
        ' Submits the row's edit image button together with hdnEditEventId set to the row's event
        ' id, then checks that the editor opened.
        Dim button = Regex.Match(b.Row(title), "name=""([^""]*editImgBtn)""").Groups(1).Value
        b.Submit(button, ("hdnEditEventId", EventId(b, title)))
        Assert.Equal("EventDetail.aspx", b.Path)
        Return b
    End Function

    Shared Function Values(b As Browser, id As String) As List(Of String)
        ' Collects, in page order, the value of every input whose id contains id. Because grid ids
        ' carry row prefixes, "txtCntName" matches every contact row. The value attribute must
        ' come before the id in the tag.
        Return Regex.Matches(b.Html, "<input[^>]*value=""([^""]*)""[^>]*id=""[^""]*" & id & "[^""]*""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    <Theory>
    <InlineData("|cboCategory=Choose a Category", "* Please enter event title!* Please select a category!* Please enter short description!")>
    <InlineData("", "* Please enter a valid date range!")>
    <InlineData("cboStartMonth=March", "* Please enter a valid date range!")>
    <InlineData("cboStartMonth=March|cboStartDay=9|cboStartYear=2024|cboEndMonth=March|cboEndDay=5|cboEndYear=2024", "* Start date should not be greater than end date!")>
    <InlineData("@range|txtContactName=Ann", "* You must provide a contact phone no!")>
    <InlineData("@range|txtContactPhoneNo=555", "* You must provide a contact name!")>
    <InlineData("@range|txtContactEmail=ann@example.org", "* You must provide a contact name and phone no!")>
    <InlineData("@range|txtContactName=Ann|txtContactPhoneNo=555|txtContactEmail=not-an-address", "* You must provide a valid email address!")>
    <InlineData("@range|txtUrlTitle=Tickets", "Please enter an url link!")>
    <InlineData("@range|txtUrlLink=http://example.org", "Please enter a url title!")>
    <InlineData("@range|txtUrlTitle=Tickets|txtUrlLink=example dot org", "* You must provide a valid web address!")>
    Sub SavingNewEventChecksItsInput(spec As String, message As String)
        Dim b = NewEditor()
        Dim title = "Refused " & Guid.NewGuid().ToString("N")
        ' For "@range|txtUrlTitle=Tickets" the form is Basics, then the six May 2030 combos, then
        ' an empty piece that Changes drops, then txtUrlTitle=Tickets.
        Dim form = If(spec.StartsWith("|"), "", Basics(b, title)) & spec.Replace("@range", Range("Start", "May", "1", "2030") & Range("End", "May", "2", "2030"))
        b.Submit("btnSaveEventDetail", Changes(form))
        Assert.Equal("EventDetail.aspx", b.Path)
        Assert.Equal(message, b.Text("lblMessage"))
        ' nothing of the refused event is kept
        Assert.Null(b.Get("Event.aspx").Row(title))
    End Sub

    <Fact>
    Sub SavesNewEventWithEverythingAndOpensIt()
        Dim b = NewEditor()
        ' One submit sends both uploads along with every field, including a contact and a URL
        ' typed into the entry fields.
        b.SubmitFiles("btnSaveEventDetail", {("fuSponsorsLogo", SponsorPng), ("fuEventsLogo", EventPng)}, Changes(Basics(b, "Spring Fair " & Run) &
            Range("Start", "March", "5", "2024") & Range("End", "March", "9", "2024") & "chkComingSoon=on|chkSunday=on|" &
            "txtContactName=Ann Lee|txtContactEmail=ann@example.org|txtContactPhoneNo=555-0100|txtUrlTitle=Tickets|txtUrlLink=https://example.org/tickets"))
        Assert.Equal("Event.aspx", b.Path)
        Dim row = b.Row("Spring Fair " & Run)
        Assert.Contains("General", row)
        ' The list shows the range as long dates: March 5, 2024 is a Tuesday and March 9, 2024 is
        ' a Saturday.
        Assert.Contains("Tuesday, March 05, 2024-Saturday, March 09, 2024", row)

        Open(b, "Spring Fair " & Run)
        Assert.Equal("Update >", b.InputValue("btnSaveEventDetail"))
        Assert.Equal("Spring Fair " & Run, b.InputValue("txtEventTitle"))
        ' Checks that "General" is the selected option by finding selected="selected" right before
        ' its value.
        Assert.Contains("selected=""selected"" value=""" & b.OptionValue("cboCategory", "General"), b.Html)
        Assert.Equal("Long text", b.FormFields()("txtLongDescription"))
        Assert.Equal("on", b.FormFields()("chkComingSoon"))
        Assert.Equal("on", b.FormFields()("chkSunday"))
        ' An unchecked box is not posted, so only Sunday of the day boxes was stored.
        Assert.False(b.FormFields().ContainsKey("chkMonday"))
        ' The contact and URL typed into the entry fields now appear as listed grid rows.
        Assert.Equal({"Ann Lee", "ann@example.org", "555-0100"}, Values(b, "txtCntName").Concat(Values(b, "txtContEmail")).Concat(Values(b, "txtContPhone")))
        Assert.Equal({"Tickets", "https://example.org/tickets"}, Values(b, "txtNewUrlTitle").Concat(Values(b, "txtNewUrlLink")))
        Assert.Equal("March", b.FormFields()("grdAnotherDateRange$ctl01$cboStartMonth"))
        Assert.NotNull(b.Text("lblComgSoonStatus"))   ' the first day is past
        ' Each logo is read back through its handler by the id found in the page. Byte equality
        ' shows the upload was stored unchanged.
        Dim sponsor = Regex.Match(b.Html, "showSponsorLogo\.ashx\?id=(\d+)").Groups(1).Value
        Dim logo = Regex.Match(b.Html, "showEventLogo\.ashx\?id=(\d+)").Groups(1).Value
        Assert.Equal(SponsorPng, b.GetBytes("showSponsorLogo.ashx?id=" & sponsor))
        Assert.Equal(EventPng, b.GetBytes("showEventLogo.ashx?id=" & logo))
    End Sub

    <Fact>
    Sub AddAnotherStoresNewEventThenAddsNumberedRows()
        Dim b = NewEditor()
        Dim form = Basics(b, "Summer Camp " & Run)
        ' Add Another Date on a new event stores the event at once, which fills hdnSubSaveId, and
        ' shows no message. lblMaxDateRange then reads one more than the number of stored ranges:
        ' 2 after one and 3 after two.
        b.Submit("btnAddAnotherDate", Changes(form & Range("Start", "July", "1", "2030") & Range("End", "July", "5", "2030")))
        Assert.Equal("", b.Text("lblMessage"))
        Assert.NotEqual("", b.InputValue("hdnSubSaveId"))
        Assert.Equal("2", b.Text("lblMaxDateRange"))
        Assert.Equal("Month", b.FormFields()("cboStartMonth"))
        b.Submit("btnAddAnotherDate", Changes(Range("Start", "August", "1", "2030") & Range("End", "August", "5", "2030")))
        Assert.Equal("3", b.Text("lblMaxDateRange"))
        ' Contacts are numbered the same way: lblContNo reads 2 after the first is stored, and
        ' that first row's label reads 1.
        b.Submit("btnAddAnotherContact", Changes("txtContactName=Bo|txtContactPhoneNo=555"))
        Assert.Equal("2", b.Text("lblContNo"))
        Assert.Equal("1", b.Text(Regex.Match(b.Html, "id=""(grdContact_ctl01_lblContactNo[^""]*)""").Groups(1).Value))
        b.Submit("btnAnotherUrl", Changes("txtUrlTitle=Camp|txtUrlLink=http://example.org/camp"))
        Assert.Equal("2", b.Text("lblUrl"))
        b.SubmitFiles("btnAnotherSpLogo", {("fuSponsorsLogo", SponsorPng)})
        Assert.Contains("showSponsorLogo.ashx?id=", b.Html)
        b.SubmitFiles("btnAnotherEventLogo", {("fuEventsLogo", EventPng)})
        Assert.Contains("showEventLogo.ashx?id=", b.Html)

        ' another user saves a newer event before this one is saved
        Dim other = NewEditor()
        ' A second browser saves a separate event while this one is still being edited.
        other.Submit("btnSaveEventDetail", Changes(Basics(other, "Other Camp " & Run) & Range("Start", "July", "1", "2030") & Range("End", "July", "2", "2030")))

        ' The final Save adds the contact Cat. Single shows it updated the event stored by Add
        ' Another and did not store a second copy.
        b.Submit("btnSaveEventDetail", Changes("txtContactName=Cat|txtContactPhoneNo=556"))
        Assert.Equal("Event.aspx", b.Path)
        Assert.Single(Regex.Matches(b.Html, ">Summer Camp " & Run & "<"))
        Assert.Contains("Thursday, August 01, 2030-Monday, August 05, 2030", b.Row("Summer Camp " & Run))
        Open(b, "Summer Camp " & Run)
        Assert.Null(b.Text("lblComgSoonStatus"))      ' the first day is still to come
        ' Still 3, because the final Save had an empty range entry and added no range.
        Assert.Equal("3", b.Text("lblMaxDateRange"))
        Assert.Equal({"Bo", "Cat"}, Values(b, "txtCntName"))
    End Sub

    <Fact>
    Sub RefusedClickNeitherLosesNorDoublesNewEvent()
        ' a contact refused on Add Another Contact, then given its phone
        Dim b = NewEditor()
        ' A name without a phone is refused. The name stays on the form, so posting only the phone
        ' on the second click stores the contact.
        b.Submit("btnAddAnotherContact", Changes(Basics(b, "Second Try " & Run) & "txtContactName=Eve"))
        Assert.Equal("* You must provide a contact phone no!", b.Text("lblMessage"))
        b.Submit("btnAddAnotherContact", Changes("txtContactPhoneNo=556"))
        b.Submit("btnSaveEventDetail", Changes(Range("Start", "April", "1", "2035") & Range("End", "April", "2", "2035")))
        Assert.Contains("Sunday, April 01, 2035-Monday, April 02, 2035", b.Row("Second Try " & Run))
        Assert.Equal({"Eve"}, Values(Open(b, "Second Try " & Run), "txtCntName"))

        ' a contact stored on Add Another Contact, then a refused date range on Save
        b = NewEditor()
        b.Submit("btnAddAnotherContact", Changes(Basics(b, "Third Try " & Run) & "txtContactName=Flo|txtContactPhoneNo=557"))
        ' February 30 makes the range invalid. The retry posts only the start month and day, and
        ' the other fields keep their values from the form.
        b.Submit("btnSaveEventDetail", Changes(Range("Start", "February", "30", "2035") & Range("End", "March", "2", "2035")))
        Assert.Equal("* Please enter a valid date range!", b.Text("lblMessage"))
        b.Submit("btnSaveEventDetail", Changes("cboStartMonth=March|cboStartDay=1"))
        ' Exactly one row shows that the refused Save did not store the event a second time.
        Assert.Single(Regex.Matches(b.Html, ">Third Try " & Run & "<"))
        Assert.Equal({"Flo"}, Values(Open(b, "Third Try " & Run), "txtCntName"))
    End Sub

    <Fact>
    Sub UpdateStoresListedRowsAndNewOnes()
        Dim b = NewEditor()
        b.Submit("btnSaveEventDetail", Changes(Basics(b, "Autumn Talk " & Run) & Range("Start", "October", "1", "2031") & Range("End", "October", "2", "2031") &
            "txtContactName=Cy|txtContactPhoneNo=1|txtUrlTitle=Old|txtUrlLink=http://example.org/old"))
        Open(b, "Autumn Talk " & Run)
        ' One Update post both edits the listed rows (the end day, contact name and URL title) and
        ' adds a new contact, URL and November range from the entry fields.
        b.Submit("btnSaveEventDetail", ("txtEventTitle", "Autumn Talks " & Run), ("grdAnotherDateRange$ctl01$cboEndDay", "3"), ("grdContact$ctl01$txtCntName", "Cyd"), ("grdUrl$ctl01$txtNewUrlTitle", "New title"),
            ("txtContactName", "Di"), ("txtContactPhoneNo", "2"), ("txtUrlTitle", "More"), ("txtUrlLink", "http://example.org/more"),
            ("cboStartMonth", "November"), ("cboStartDay", "1"), ("cboStartYear", "2031"), ("cboEndMonth", "November"), ("cboEndDay", "9"), ("cboEndYear", "2031"))
        Assert.Equal("Event.aspx", b.Path)
        Assert.Contains("Saturday, November 01, 2031-Sunday, November 09, 2031", b.Row("Autumn Talks " & Run))
        Open(b, "Autumn Talks " & Run)
        Assert.Equal({"Cyd", "Di"}, Values(b, "txtCntName"))
        Assert.Equal({"New title", "More"}, Values(b, "txtNewUrlTitle"))
        Assert.Equal("3", b.Text("lblMaxDateRange"))
        Assert.Equal("3", b.FormFields()("grdAnotherDateRange$ctl02$cboEndDay"))   ' the older range, listed second
    End Sub

    <Fact>
    Sub DeletesLogosFromTheirLists()
        Dim b = NewEditor()
        b.SubmitFiles("btnSaveEventDetail", {("fuSponsorsLogo", SponsorPng), ("fuEventsLogo", EventPng)},
            Changes(Basics(b, "Logo Show " & Run) & Range("Start", "June", "1", "2032") & Range("End", "June", "2", "2032")))
        Open(b, "Logo Show " & Run)
        ' Deletes through the data list's own __doPostBack target. Removing the sponsor logo
        ' leaves the event logo in place.
        b.PostBack(Regex.Match(b.Html, "__doPostBack\(&#39;(dlSpnLogo[^&]*)&#39;").Groups(1).Value)
        Assert.DoesNotContain("showSponsorLogo.ashx", b.Html)
        Assert.Contains("showEventLogo.ashx", b.Html)
        b.PostBack(Regex.Match(b.Html, "__doPostBack\(&#39;(dlEventLogo[^&]*)&#39;").Groups(1).Value)
        Assert.DoesNotContain("showEventLogo.ashx", b.Html)
    End Sub

    <Fact>
    Sub ListOpensEditorForRowAndForNewEvent()
        Dim b = NewEditor()
        b.Submit("btnSaveEventDetail", Changes(Basics(b, "Winter Gala " & Run) & Range("Start", "December", "1", "2033") & Range("End", "December", "1", "2033")))
        Assert.Equal("Winter Gala " & Run, Open(b, "Winter Gala " & Run).InputValue("txtEventTitle"))
        ' btnAddNewEvent opens an empty editor. Its caption reads "Save >" instead of the "Update
        ' >" shown for a stored event.
        b.Get("Event.aspx").Submit("btnAddNewEvent")
        Assert.Equal("EventDetail.aspx", b.Path)
        Assert.Null(b.InputValue("txtEventTitle"))
        Assert.Equal("Save >", b.InputValue("btnSaveEventDetail"))
    End Sub

    <Fact>
    Sub DeleteThroughThePopupUntilNoRecords()
        Dim b = NewEditor()
        b.Submit("btnSaveEventDetail", Changes(Basics(b, "Doomed Event " & Run) & Range("Start", "January", "1", "2034") & Range("End", "January", "1", "2034")))
        Assert.Contains("fnClickDelete(&#39;btnModalDelete&#39;", b.Html)
        ' Deletes the first event on the list on each pass until no popup id remains, which
        ' includes events stored by other tests. Each pass checks that its id has gone, so an
        ' event that cannot be deleted fails the test instead of looping forever.
        Do
            Dim id = Regex.Match(b.Html, "ShowMyModalPopup\(&#39;(\d+)&#39;").Groups(1).Value
            If id = "" Then Exit Do
            b.PostBack("btnModalDelete", changes:={("hdnEventId", id)})
            Assert.DoesNotContain($"ShowMyModalPopup(&#39;{id}&#39;", b.Html)
        Loop
        Assert.Equal("* No Records Found!", b.Text("lblMessage"))
    End Sub

End Class
