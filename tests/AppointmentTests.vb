' Member appointments (data: data/10-appointments.sql). The tests book only for members
' 1001 and 1003, each under a last name of its own, and find their rows by it.
Public Class AppointmentTests
    ''' <summary>
    ''' A last name no other run shares: a fixed prefix plus ten hex digits of a new GUID, so a
    ''' search by it finds only this test's bookings.
    ''' </summary>
    Private Shared Function Unique() As String
        Return "Sipsuk-Ten-" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>
    ''' Posts the booking form with a default for each field; more holds name/value pairs that
    ''' override them. A name among the defaults has its pair removed and the new pair appended, so
    ''' Book(page, last, "DropDownList1", "--") sends "--" in place of "09". A name not among them
    ''' is just appended, and Browser.Post then replaces the form's own value for it.
    ''' </summary>
    Private Shared Sub Book(page As Browser, last As String, ParamArray more() As String)
        Dim fields As New List(Of String) From {"txtLast", last, "txtSelectDate", "20/12/2026", "DropDownList1", "09",
                                                 "txtTime", "5", "txtNote", "Foot spa", "btnSave", "Save"}
        ' Step 2 walks pairs, so more must have an even length; an odd one fails on more(i + 1).
        For i = 0 To more.Length - 1 Step 2
            Dim at = fields.IndexOf(more(i))
            If at >= 0 Then fields.RemoveRange(at, 2)
            fields.AddRange({more(i), more(i + 1)})
        Next
        page.Post(fields.ToArray())
    End Sub

    Private Shared Function SearchByLast(last As String, ParamArray more() As String) As Browser
        Dim page As New Browser
        page.Open("Search.aspx")
        ' The image button is posted as its .x and .y click coordinates, and the pairs in more
        ' follow them.
        Dim fields As New List(Of String) From {"txtLast", last, "ImageButton1.x", "1", "ImageButton1.y", "1"}
        fields.AddRange(more)
        page.Post(fields.ToArray())
        Return page
    End Function

    <Fact>
    Public Sub InputFindsMemberByCodeAndBooks()
        Dim page As New Browser, last = Unique()
        page.Open("Input.aspx")
        ' Finding a member by code fills the form with that member's first name and phone before
        ' booking.
        page.Post("txtCode", "TEN-1001", "ImageButton1.x", "1", "ImageButton1.y", "1")
        Assert.Contains("value=""Pranee""", page.Html)
        Assert.Contains("value=""02-610-1001""", page.Html)
        ' The hour list is set to "--" here, and the booking is still expected to succeed.
        Book(page, last, "DropDownList1", "--")
        Assert.Contains("alert('Insert Complete!')", page.Html)
        ' A fresh browser searches by the unique last name, so the values shown can only come from
        ' the row just booked.
        Dim found = SearchByLast(last)
        Assert.Contains("value=""Pranee""", found.Html)
        Assert.Contains("value=""02-610-1001""", found.Html)
    End Sub

    <Fact>
    Public Sub InputListsMembersByNameAndBooksFromTheLink()
        Dim page As New Browser, last = Unique()
        page.Open("Input.aspx")
        ' A partial last name lists every matching member, each name linked to Input.aspx with its
        ' MemberID.
        page.Post("txtLast", "Sipsuk-Ten", "btnSearch", "Search")
        Assert.Contains("TEN-1001 Pranee Sipsuk-Ten 02-610-1001", page.Text)
        Assert.Contains("TEN-2003 Malee Sipsuk-Ten 02-610-2003", page.Text)
        Assert.Contains("<A HREF='Input.aspx?MemberID=1003'>Malee Sipsuk-Ten</a>", page.Html)
        page.Open("Input.aspx?MemberID=1003")
        Assert.Contains("value=""Malee""", page.Html)
        ' The phone typed here is the one the search later shows for the booking.
        Book(page, last, "txtReTel", "089-000-1003")
        Assert.Contains("alert('Insert Complete!')", page.Html)
        Dim found = SearchByLast(last)
        Assert.Contains("value=""Malee""", found.Html)
        Assert.Contains("value=""089-000-1003""", found.Html)
    End Sub

    <Fact>
    Public Sub InputRefusesMissingOrBadFieldsAndWritesNothing()
        Dim last = Unique(), form As New Browser
        form.Open("Input.aspx")
        ' The hour drop-down offers 23 but not 24.
        Assert.Contains(">23</option>", form.Html)
        Assert.DoesNotContain(">24</option>", form.Html)
        ' Each case pairs one overridden field with the alert it must raise. The rest of Book's
        ' defaults stay valid, so only that field is at fault: a day past the month's end and 75
        ' minutes are checked as well as blanks.
        Dim cases = {({"txtNote", ""}, "Please enter a note"), ({"txtName", ""}, "Please enter a first name"),
                     ({"txtLast", ""}, "Please enter a last name"), ({"txtSelectDate", ""}, "Please enter a date"),
                     ({"txtSelectDate", "31/2/2026"}, "Invalid date"), ({"txtTime", "75"}, "Minutes must be 0 to 59")}
        For Each c In cases
            Dim page As New Browser
            page.Open("Input.aspx?MemberID=1001")
            ' c.Item1 is a two-string array passed as Book's ParamArray, so it overrides just that
            ' one field.
            Book(page, last, c.Item1)
            Assert.Contains("alert('" & c.Item2 & "')", page.Html)
            Assert.DoesNotContain("Insert Complete!", page.Html)
        Next
        ' Every case was booked under the same last name, so a search by it showing no member
        ' first name proves that none of the six posts wrote a row.
        Assert.DoesNotContain("value=""Pranee""", SearchByLast(last).Html)
    End Sub

    <Fact>
    Public Sub SearchListsCommentedPendingAndMarksTickedDone()
        Dim page As New Browser, last = Unique()
        page.Open("Input.aspx?MemberID=1003")
        ' Two bookings give two appointment links under one last name.
        Book(page, last)
        Book(page, last)
        ' The appointment IDs are read, in page order, from the result's
        ' Search.aspx?AppointmentID= links.
        Dim ids = Regex.Matches(SearchByLast(last).Html, "Search\.aspx\?AppointmentID=(\d+)").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(2, ids.Count)
        page.Open("Search.aspx")
        ' Bookings without a comment are not in the default list.
        Assert.DoesNotContain(last, page.Text)
        page.Open("Comment.aspx?AppointmentID=" & ids(0))
        ' A comment on the first appointment puts it in the default list, with an Update link to
        ' its comment page and a delete confirmation script.
        page.Post("txtComment", "Call back " & last, "btnInsert", "Save")
        page.Open("Search.aspx")
        Assert.Contains("function confirm_delete() {" & vbLf & "  return confirm(", page.Html)
        Assert.Contains("onclick=""return confirm_delete();""", page.Html)
        Assert.Contains("<a href=""Comment.aspx?AppointmentID=" & ids(0) & """", page.Html)
        Assert.Contains(ids(0) & " Update Malee " & last & " 02-610-2003 20 Dec 26", page.Text)
        ' The grid gives each row's check box a generated name; this finds the one just before the
        ' span showing ids(0), so only that row is ticked.
        Dim row = Regex.Match(page.Html, "name=""([^""]+CheckBox1)"" />\s*<span[^>]*>" & ids(0) & "<")
        page.Post(row.Groups(1).Value, "on", "btnUpdate", "Mark as done")
        Assert.Contains("alert('Update Complete!')", page.Html)
        page.Open("Search.aspx")
        ' Once it is marked done, the row leaves the default list.
        Assert.DoesNotContain(last, page.Text)
    End Sub

    <Fact>
    Public Sub SearchInsertDateRangeKeepsBothBounds()
        ' A range ending with the first month finds one appointment's phone; a wider one finds
        ' both 1000 and 1001.
        Dim page = SearchByLast("Sipsuk-Ten", "txtName", "Kanda", "txtSelectDateStart", "1/1/2026", "txtSelectDateEnd", "31/1/2026")
        Assert.Contains("value=""081-610-0101""", page.Html)
        page = SearchByLast("Sipsuk-Ten", "txtName", "Kanda", "txtSelectDateStart", "1/1/2026", "txtSelectDateEnd", "10/3/2026")
        Assert.Contains("<A HREF='Search.aspx?AppointmentID=1000'>Kanda Sipsuk-Ten</a>", page.Html)
        Assert.Contains("<A HREF='Search.aspx?AppointmentID=1001'>Kanda Sipsuk-Ten</a>", page.Html)
        Assert.Contains("Kanda Sipsuk-Ten 081-610-0303", page.Text)
        ' Insert dates alone are a search too.
        page = SearchByLast("", "txtSelectDateStart", "1/1/2026", "txtSelectDateEnd", "31/1/2026")
        ' No alert: an empty last name is allowed when insert dates are given.
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("value=""081-610-0101""", page.Html)
    End Sub

    <Fact>
    Public Sub SearchRefusesMissingFieldsAndBackwardRange()
        For Each c In {({"txtNote", ""}, "Please enter a note"), ({"txtName", ""}, "Please enter a first name"), ({"txtLast", ""}, "Please enter a last name")}
            Dim page As New Browser
            page.Open("Search.aspx")
            Dim fields = {"txtName", "Malee", "txtLast", "Sipsuk-Ten", "txtNote", "Facial", "btnApp", "Add appointment"}
            ' Array.IndexOf finds the name's slot and +1 its value, so each case blanks exactly
            ' one of the three required fields while btnApp is posted.
            fields(Array.IndexOf(fields, c.Item1(0)) + 1) = c.Item1(1)
            page.Post(fields)
            Assert.Contains("alert('" & c.Item2 & "')", page.Html)
        Next
        ' A start after the end is refused, and no result row for appointment 1000 is shown.
        Dim range = SearchByLast("Sipsuk-Ten", "txtSelectDateStart", "10/3/2026", "txtSelectDateEnd", "1/1/2026")
        Assert.Contains("alert('Invalid date')", range.Html)
        Assert.DoesNotContain("AppointmentID=1000'", range.Html)
    End Sub

    <Fact>
    Public Sub NoteBoxesStartEmptyAndAreNotSavedUntouched()
        Dim page As New Browser
        page.Open("Input.aspx?MemberID=1001")
        ' The pattern allows a single line break before </textarea>, which Browser strips when it
        ' posts, so the box holds no text.
        Assert.Matches("<textarea [^>]*name=""txtNote""[^>]*>\r?\n?</textarea>", page.Html)
        ' txtNote isn't given, so the form's own empty note is posted and the save is refused.
        page.Post("txtLast", Unique(), "txtSelectDate", "20/12/2026", "btnSave", "Save")
        Assert.Contains("alert('Please enter a note')", page.Html)
        page.Open("Comment.aspx?AppointmentID=1001")
        ' Counts the numbered comments shown, to compare after an untouched save.
        Dim count = Regex.Matches(page.Text, "No\. \d").Count
        Assert.Matches("<textarea [^>]*name=""txtComment""[^>]*>\r?\n?</textarea>", page.Html)
        ' Posting only the button sends the comment box as the page gave it, empty; the count must
        ' not change.
        page.Post("btnInsert", "Save")
        page.Open("Comment.aspx?AppointmentID=1001")
        Assert.Equal(count, Regex.Matches(page.Text, "No\. \d").Count)
    End Sub

    <Fact>
    Public Sub CommentListsNumberedCommentsAndAddsOne()
        Dim page As New Browser, text = Unique()
        page.Open("Comment.aspx?AppointmentID=1000")
        ' Existing comments are listed in order, numbered from 0, each with its time.
        Assert.Contains("Note No. 0 Asked for a female therapist 11 Jan 2026 10:00:00 AM No. 1 Confirmed by phone 12 Jan 2026 11:15:00 AM", page.Text)
        page.Post("txtComment", text, "btnInsert", "Save")
        ' The new comment is shown with today's date in the invariant dd MMM yyyy form.
        Assert.Contains(text & " " & Date.Today.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture), page.Text)
        ' The same alert follows a save whether or not the comment was kept.
        Assert.Contains("alert('Done (empty comments are not saved)')", page.Html)
    End Sub

    <Fact>
    Public Sub CommentRefusesAnEmptyOne()
        Dim page As New Browser
        page.Open("Comment.aspx?AppointmentID=1001")
        Dim count = Regex.Matches(page.Text, "No\. \d").Count
        ' Two spaces count as empty: the alert shows and the count stays the same.
        page.Post("txtComment", "  ", "btnInsert", "Save")
        Assert.Contains("alert('Done (empty comments are not saved)')", page.Html)
        page.Open("Comment.aspx?AppointmentID=1001")
        Assert.Equal(count, Regex.Matches(page.Text, "No\. \d").Count)
    End Sub
End Class
