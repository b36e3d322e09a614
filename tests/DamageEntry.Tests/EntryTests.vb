''' <summary>Saving, listing, searching, viewing, deleting and printing entries, and New.</summary>
Public Class EntryTests
    ''' <summary>
    ''' Checks a save end to end: the stock falls by the saved quantity, the number moves on, the
    ''' grid empties and the print question follows.
    ''' </summary>
    <Fact>
    Public Sub SaveStoresTheEntryAndTakesTheStock()
        Dim _client = SiteClient.SignedIn()
        Dim _qoh = _client.Qoh("PCM")
        Dim _dmNo = _client.SaveEntry("Broken strips", "PCM 3")
        Assert.Equal(_qoh - 3, _client.Qoh("PCM"))
        ' The next number is the saved one plus one, padded to six digits; for example, "000041"
        ' becomes "000042".
        Assert.Equal((CInt(_dmNo) + 1).ToString("000000"), _client.Fields("txt_sl"))
        Assert.Empty(_client.Lines("hdnItemId"))
        Assert.Contains("UserMsgBox('Do you want to print ?','Print Confirmation')", _client.Html)
        ' Answering the print question through MsgButton sets hdnSerial to a numeric serial and
        ' emits PrintData();.
        _client.PostBack("MsgButton")
        Assert.Matches("^\d+$", _client.Fields("hdnSerial"))
        Assert.Contains("PrintData();", _client.Html)
    End Sub

    <Theory>
    <InlineData("", "Add Any Item")>
    <InlineData("PCM 1", "Enter Description")>
    Public Sub SaveWarns(line As String, warning As String)
        ' With no line, the save warns "Add Any Item"; with a PCM line but no description, it
        ' warns "Enter Description". In both cases the QOH of PCM is unchanged, which shows
        ' nothing was posted.
        Dim _client = SiteClient.SignedIn()
        Dim _qoh = _client.Qoh("PCM")
        If line <> "" Then _client.AddLine("PCM", "1")
        _client.PostBack("SaveButton")
        ' The pattern allows an optional space on either side of the comma in the generated
        ' ShowError call.
        Assert.Matches("ShowError\('Warning' ?, ?'" & warning & "'\);", _client.Html)
        Assert.Equal(_qoh, _client.Qoh("PCM"))
    End Sub

    <Fact>
    Public Sub SearchListsEntriesByDateAndNumberAndClearResets()
        Dim _client = SiteClient.SignedIn()
        Dim _dmNo = _client.SaveEntry("Expired", "NS 1")
        ' Searches for the number without its leading zeros, for example "000041" as "41", and it
        ' must still find exactly one row.
        _client.Fields("txtDocId") = CInt(_dmNo).ToString()
        _client.PostBack("btnSearch")
        Assert.Equal(1, Regex.Matches(_client.Html, "name=""[^""]+ListingimgEdit""").Count)
        Assert.Matches(_dmNo & "\s*</td>\s*<td class=''>\s*" & SiteClient.Today & "\s*</td>\s*<td class=''>\s*Anna Joseph", _client.Html)
        ' A January 2020 date range excludes today's entry, so no view buttons are listed.
        _client.Fields("txtFDate") = "01/01/2020"
        _client.Fields("txtTDate") = "31/01/2020"
        _client.PostBack("btnSearch")
        Assert.Equal(0, Regex.Matches(_client.Html, "name=""[^""]+ListingimgEdit""").Count)
        ' Clear empties the number and sets the To date back to today, and the default range then
        ' lists the entry again.
        _client.PostBack("btnClear")
        Assert.Equal("", _client.Fields("txtDocId"))
        Assert.Equal(SiteClient.Today, _client.Fields("txtTDate"))
        Assert.Matches("<td class=''>\s*" & _dmNo & "\s*</td>", _client.Html)
    End Sub

    <Theory>
    <InlineData("", "01/01/2020", "Enter From Date ")>
    <InlineData("01/01/2020", "", "Enter To Date ")>
    <InlineData("02/01/2020", "01/01/2020", "To date must be greater than From date ")>
    Public Sub SearchWarnsOnDates(fromDate As String, toDate As String, warning As String)
        Dim _client = SiteClient.SignedIn()
        _client.Fields("txtFDate") = fromDate
        _client.Fields("txtTDate") = toDate
        _client.PostBack("btnSearch")
        ' Each warning text ends in a space. With any of them, the listing script ChagePageView is
        ' not emitted.
        Assert.Contains("ShowError('Warning','" & warning & "');", _client.Html)
        Assert.DoesNotContain("ChagePageView();", _client.Html)
    End Sub

    <Fact>
    Public Sub ViewShowsTheEntry()
        Dim _client = SiteClient.SignedIn()
        ' PCM 3 (60.00) plus NS 2 (70.00) gives the viewed total of 130.00, and the lines come
        ' back in order as IT001 then IT003.
        Dim _dmNo = _client.SaveEntry("Wet cartons", "PCM 3", "NS 2")
        _client.ViewEntry(_dmNo)
        Assert.Equal({"IT001", "IT003"}, _client.Lines("hdnMedCode"))
        Assert.Equal("Wet cartons", _client.Fields("txt_desc"))
        Assert.Equal("130.00", _client.Div("div_amount"))
        Assert.Equal(SiteClient.Today, _client.Div("div_date"))
        Assert.Equal(_dmNo, _client.Fields("txt_sl"))
        ' View mode offers cancel and print, drops save, and shows the back button by script.
        Assert.Contains("name=""BtnCancel""", _client.Html)
        Assert.Contains("name=""btnPrint""", _client.Html)
        Assert.DoesNotContain("name=""SaveButton""", _client.Html)
        Assert.Contains("$('#BackButton').show();", _client.Html)
    End Sub

    <Fact>
    Public Sub DeleteCancelsTheEntryAndReturnsTheStock()
        Dim _client = SiteClient.SignedIn()
        Dim _qoh = _client.Qoh("AMX")
        Dim _dmNo = _client.SaveEntry("Crushed box", "AMX 4")
        _client.ViewEntry(_dmNo)
        ' Delete asks for confirmation first and MsgButton answers it. Afterwards, AMX's QOH is
        ' back at the value read before the save, and a search by the number lists nothing.
        _client.PostBack("btndelete")
        Assert.Contains("UserMsgBox('Do you want to delete ?',' Confirmation')", _client.Html)
        _client.PostBack("MsgButton")
        Assert.Contains("ShowError('Info','Data deleted successfully');", _client.Html)
        Assert.Equal(_qoh, _client.Qoh("AMX"))
        _client.Fields("txtDocId") = _dmNo
        _client.PostBack("btnSearch")
        Assert.DoesNotContain("ListingimgEdit", _client.Html)
    End Sub

    <Fact>
    Public Sub NewGoesBackToAFreshEntry()
        Dim _client = SiteClient.SignedIn()
        Dim _dmNo = _client.SaveEntry("Leaking", "NS 1")
        _client.ViewEntry(_dmNo)
        ' BackButton leaves view mode for a new entry numbered one after the viewed one, with no
        ' lines and an empty description.
        _client.PostBack("BackButton")
        Assert.Equal((CInt(_dmNo) + 1).ToString("000000"), _client.Fields("txt_sl"))
        Assert.Empty(_client.Lines("hdnItemId"))
        Assert.Equal("", _client.Fields("txt_desc"))
        Assert.Contains("name=""SaveButton""", _client.Html)
        Assert.Contains("changeToPageLoadView();", _client.Html)
    End Sub

    <Fact>
    Public Sub PrintShowsTheSavedEntryOrNotFound()
        Dim _client = SiteClient.SignedIn()
        Dim _dmNo = _client.SaveEntry("Print me", "AMX 5", "NS 2")
        _client.PostBack("MsgButton")
        ' Fetches the print page directly, using the serial set by the print answer. AMX 5 (30.00)
        ' and NS 2 (70.00) make the total of 100.00.
        Dim _html = _client.Http.GetStringAsync("/Indent/DamageMedicinePrint.aspx?Serial=" & _client.Fields("hdnSerial")).Result
        Assert.Matches("<td[^>]*>" & _dmNo & "</td>\s*<td>Date</td>\s*<td[^>]*>" & SiteClient.Today & "</td>\s*<td>Outlet</td>\s*<td[^>]*>Main Pharmacy</td>", _html)
        Assert.Matches("<td>AMX</td>\s*<td>Amoxicillin 250mg Cap</td>\s*<td>A201</td>\s*<td>Box</td>\s*<td[^>]*>5\.00</td>\s*<td[^>]*>120\.000</td>\s*<td[^>]*>30\.00</td>", _html)
        Assert.Contains(">Print me</td>", _html)
        Assert.Contains("Total <span id=""spnTotal"">100.00</span>", _html)
        Assert.Contains("window.print();", _html)
        ' A serial with no entry gives the not-found text and no print script.
        _html = _client.Http.GetStringAsync("/Indent/DamageMedicinePrint.aspx?Serial=999999").Result
        Assert.Contains("Damage entry not found.", _html)
        Assert.DoesNotContain("window.print();", _html)
    End Sub
End Class
