''' <summary>Opening the page, the sign-in check, Module=PB and the page methods.</summary>
Public Class PageTests
    <Fact>
    Public Sub OpenPageShowsNextNumberTodayAndOutlet()
        Dim _client = SiteClient.SignedIn()
        ' A fresh page shows a six-digit number mirrored in hdn_dmno, today's date, and the
        ' signed-in outlet. Its search range runs from four days before today to today.
        Assert.Matches("^\d{6}$", _client.Fields("txt_sl"))
        Assert.Equal(_client.Fields("txt_sl"), _client.Fields("hdn_dmno"))
        Assert.Equal(SiteClient.Today, _client.Div("div_date"))
        Assert.Equal("Main Pharmacy", _client.Fields("txtoutlet"))
        Assert.Equal(Date.Today.AddDays(-4).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture), _client.Fields("txtFDate"))
        Assert.Equal(SiteClient.Today, _client.Fields("txtTDate"))
        Assert.Empty(_client.Lines("hdnItemId"))
        Assert.NotEqual("", _client.EntryRow())
        Assert.Contains("id=""idRptrStoreReqHistory""", _client.Html)
    End Sub

    <Fact>
    Public Sub NotSignedInGoesToSignIn()
        ' Uses a client with no session. HttpClient follows the redirect, so the final request URI
        ' is the sign-in address carrying the page as ReturnUrl.
        Dim _response = New SiteClient().Http.GetAsync(SiteClient.PagePath).Result
        Assert.Equal("/SignIn.axd?ReturnUrl=%2fIndent%2fDamageMedicine.aspx", _response.RequestMessage.RequestUri.PathAndQuery)
    End Sub

    <Fact>
    Public Sub ModulePBTakesThePharmacyOutlet()
        ' SignedIn also posts OP02 as the pharmacy outlet. With Module=PB, the page shows Ward
        ' Pharmacy, and BindBatch lists batch P103, which the OP01 list lacks.
        Dim _client = SiteClient.SignedIn("OP01", "?Module=PB")
        Assert.Equal("Ward Pharmacy", _client.Fields("txtoutlet"))
        Assert.Contains("P103", _client.PageMethod("BindBatch", "{""itemCode"":""PCM""}"))
    End Sub

    <Fact>
    Public Sub BindBatchListsTheOutletsBatches()
        Dim _client = SiteClient.SignedIn()
        ' BindBatch matches the code regardless of case and also by item id. PCM has two batches
        ' at OP01, and an unknown code gives a not-found message.
        Dim _html = _client.PageMethod("BindBatch", "{""itemCode"":""pcm""}")
        Assert.Equal(2, Regex.Matches(_html, "onclick='getItemDetails\(this\);'").Count)
        Assert.Contains("P101", _html)
        Assert.Contains("P102", _html)
        Assert.DoesNotContain("P103", _html)
        Assert.Contains("id='hdn_purtype' value='Strip'", _html)
        Assert.Contains("P101", _client.PageMethod("BindBatch", "{""itemCode"":""IT001""}"))
        Assert.Contains("Item Details Not Found.", _client.PageMethod("BindBatch", "{""itemCode"":""NOSUCH""}"))
        ' An item name containing an apostrophe comes through the add intact.
        _client.AddLine("CSY", "1")
        Assert.Equal({"Children's Cough Syrup 100ml"}, _client.Lines("hdnItem"))
    End Sub

    <Theory>
    <InlineData("OP02", "today", "1")>
    <InlineData("OP02", "01/01/2020", "0")>
    <InlineData("OP01", "today", "0")>
    <InlineData("OP02", "31/02/2020", "2")>
    Public Sub CheckMonthlyProcessexistsAnswersForTheOutletsMonth(outlet As String, day As String, expected As String)
        Dim _client = SiteClient.SignedIn(outlet)
        ' The asserted answers are "1" for OP02 in the current month, "0" for an earlier month or
        ' for OP01, and "2" for an impossible date such as 31/02/2020.
        Assert.Equal(expected, _client.PageMethod("CheckMonthlyProcessexists", "{""paramData"":""" & If(day = "today", SiteClient.Today, day) & """}"))
    End Sub
End Class
