Imports System.IO
Imports Xunit

''' <summary>
''' These tests drive the running site over HTTP and check the database through the Site helpers.
''' Every test adds its own booking, so no test depends on rows left by another.
''' </summary>
Public Class CancelAppointmentTests

    <Fact>
    Public Sub ViewShowsTheBookingAndItsSlot()
        Dim serial = AddBooking("P100", "Asha Rao", "12 Hill Road")
        ' The fresh client holds the session cookie set during sign-in. The page comes from the
        ' redirect, using the default Time of "09:30-30".
        Dim page = SignIn(NewClient(), "U1", PageUrl(serial))
        Assert.Equal("P100 - Asha Rao", ElementText(page, "lblPatient"))
        Assert.Equal("12 Hill Road", ElementText(page, "lblAddress"))
        Assert.Equal("9876543210", ElementText(page, "lblMobile"))
        Assert.Equal("Needs a wheelchair", ElementText(page, "lblNotes"))
        Assert.Equal("Test Machine 1", ElementText(page, "lblAppDocName"))
        Assert.Equal("20/12/2026", ElementText(page, "lblAppDate"))
        Assert.Equal("09:30", ElementText(page, "lblAppStartTime"))
        Assert.Equal("10:00", ElementText(page, "lblAppEndTime"))
        ' "30 Minutes" agrees with both the 30 in the Time value and the half-hour gap between the
        ' stored start and end.
        Assert.Equal("30 Minutes", ElementText(page, "lblAppDuration"))
        ' The hidden serial is what a postback sends back. PostCancel copies it unless told
        ' otherwise.
        Assert.Equal(serial.ToString(), HiddenValue(page, "txtBK_SLNO"))
        Assert.Equal("Saved remark", ElementText(page, "txtCancelRemarks"))
        ' Stored text shows as text, not as markup.
        Dim notes = "Fistula on left arm <no BP cuff>"
        ' ElementText stops at the first '<'. If the page wrote the notes as raw markup, the
        ' captured text would end early and this check would fail.
        Assert.Equal(notes, ElementText(SignIn(NewClient(), "U1", PageUrl(AddBooking("P106", "Asha Rao", "12 Hill Road", notes))), "lblNotes"))
    End Sub

    <Fact>
    Public Sub ViewOfABookingWithoutPatientNumberOrAddressShowsTheNameAlone()
        ' Nothing becomes SQL NULL in AddBooking, so the patient label must drop the "number - "
        ' prefix and the address label must stay empty.
        Dim serial = AddBooking(Nothing, "Ravi Kumar", Nothing)
        Dim page = SignIn(NewClient(), "U1", PageUrl(serial))
        Assert.Equal("Ravi Kumar", ElementText(page, "lblPatient"))
        Assert.Equal("", ElementText(page, "lblAddress"))
    End Sub

    <Fact>
    Public Sub ViewThatCannotBeFilledSaysSoAndLogsIt()
        Dim serial = AddBooking("P101", "Asha Rao", "12 Hill Road")
        ' Serial 0 names no booking; a Time without "-" has no duration.
        For Each url In {PageUrl(0), PageUrl(serial, "09:30")}
            ' The page body starts with the failure message, so StartsWith is enough.
            Assert.StartsWith("Failed to Fill Details.", SignIn(NewClient(), "U1", url))
            ' Each failure must write a log line containing the exact path and query that was
            ' requested.
            Assert.Contains(url, File.ReadAllText(Path.Combine(SiteDir, "App_Data", "ErrorLog.txt")))
        Next
    End Sub

    <Fact>
    Public Sub CancelMarksTheBookingWithTheReasonAndUserAndClosesTheDialog()
        Dim serial = AddBooking("P102", "Asha Rao", "12 Hill Road")
        Dim client = NewClient()
        Dim page = SignIn(client, "U7", PageUrl(serial))
        ' The 70-character maxlength binds only the browser.
        Dim reason = "Patient admitted to hospital " & New String("x"c, 60)
        Dim response = PostCancel(client, PageUrl(serial), page, reason)
        ' After the cancel, the flag is "Y", the remark is the full reason and the user is the one
        ' who signed in.
        Assert.Equal("Y|" & reason & "|U7", CancelState(serial))
        Assert.Contains("window.parent.$('#AppointmentDiv').dialog('close');", response)
    End Sub

    <Fact>
    Public Sub CancelWithABlankReasonCancelsNothingAndWarns()
        Dim serial = AddBooking("P103", "Asha Rao", "12 Hill Road")
        Dim client = NewClient()
        Dim page = SignIn(client, "U7", PageUrl(serial))
        ' A reason of spaces only counts as blank, so the row keeps its flag N, its seeded remark
        ' and no user.
        Dim response = PostCancel(client, PageUrl(serial), page, "   ")
        Assert.Equal("N|Saved remark|", CancelState(serial))
        Assert.Contains("ShowError('Warning', 'Enter Reason for Cancellation');", response)
    End Sub

    <Fact>
    Public Sub CancelThatFailsShowsItsErrorMessage()
        Dim serial = AddBooking("P104", "Asha Rao", "12 Hill Road")
        Dim client = NewClient()
        Dim page = SignIn(client, "U7", PageUrl(serial))
        ' Passing "0" replaces the hidden serial, so the cancel targets no booking and the row
        ' stays untouched.
        Dim response = PostCancel(client, PageUrl(serial), page, "Patient unwell", "0")
        Assert.Equal("N|Saved remark|", CancelState(serial))
        Assert.Contains("$('#divMessage').html('No appointment with serial 0.');$('#divMessage').show();", response)
    End Sub

    <Fact>
    Public Sub SignedOutUserIsSentToTheErrorFormThatSaysTheSessionExpired()
        Dim serial = AddBooking("P105", "Asha Rao", "12 Hill Road")
        ' Without sign-in the session has no user. The client follows the redirect to ErrorForm,
        ' which writes only the message, so the whole body equals it.
        Dim page = NewClient().GetStringAsync(PageUrl(serial)).Result
        Assert.Equal("Session Expired.", page)
    End Sub

End Class
