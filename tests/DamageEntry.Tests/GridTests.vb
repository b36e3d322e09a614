''' <summary>The item grid: adding, editing, deleting lines and clearing the entry row.</summary>
Public Class GridTests
    <Fact>
    Public Sub AddRowAddsTheLineAndTotal()
        Dim _client = SiteClient.SignedIn()
        ' Picking a PCM batch with quantity 3 adds one line of batch P101 with a total of 60.00,
        ' and empties the entry row's item name.
        _client.AddLine("PCM", "3")
        Assert.Equal({"IT001"}, _client.Lines("hdnMedCode"))
        Assert.Equal({"P101"}, _client.Lines("hdnbatch"))
        Assert.Equal({"3"}, _client.Lines("hdnissueqty"))
        Assert.Equal("60.00", _client.Div("div_amount"))
        Assert.Equal("", _client.Fields(_client.EntryRow() & "txt_MedList"))
    End Sub

    <Theory>
    <InlineData("PCM", "3", "60.00")>
    <InlineData("AMX", "5", "30.00")>
    <InlineData("NS", "2", "70.00")>
    Public Sub AmountFollowsTheType(code As String, qty As String, amount As String)
        ' Checks each line's amount and the page total for a single line: PCM 3 gives 60.00, AMX 5
        ' gives 30.00 and NS 2 gives 70.00.
        Dim _client = SiteClient.SignedIn()
        _client.AddLine(code, qty)
        Assert.Equal({amount}, _client.Lines("hdnamount"))
        Assert.Equal(amount, _client.Div("div_amount"))
    End Sub

    <Theory>
    <InlineData("no item", "Select any Item")>
    <InlineData("no batch", "Please Select Batch#")>
    <InlineData("no quantity", "Enter Quantity")>
    <InlineData("zero", "Enter Quantity")>
    <InlineData("more than QOH", "Quantity should be less than or equal to Qty on Hand")>
    <InlineData("twice", "Request Already Added")>
    Public Sub AddRowWarns(entry As String, warning As String)
        ' Builds each bad entry in turn: "twice" first adds PCM once, "no item" skips the batch
        ' pick and "no batch" blanks both batch fields. The quantity is empty, 0, 1000 (above QOH)
        ' or otherwise 2.
        Dim _client = SiteClient.SignedIn()
        If entry = "twice" Then _client.AddLine("PCM", "1")
        If entry <> "no item" Then _client.PickBatch("PCM")
        Dim _prefix = _client.EntryRow()
        If entry = "no batch" Then _client.Fields(_prefix & "txt_batch") = "" : _client.Fields(_prefix & "hid_batch") = ""
        _client.Fields(_prefix & "txt_IssueQty") = If(entry = "no quantity", "", If(entry = "zero", "0", If(entry = "more than QOH", "1000", "2")))
        _client.PostBack(_prefix & "StoreReqImagebtnAdd")
        Assert.Contains("ShowError('Warning','" & warning & "');", _client.Html)
        ' Only the "twice" case keeps a line, namely the one added first.
        Assert.Equal(If(entry = "twice", 1, 0), _client.Lines("hdnItemId").Count)
    End Sub

    <Fact>
    Public Sub EditRowTakesTheLineBackAndAddReplacesIt()
        Dim _client = SiteClient.SignedIn()
        _client.AddLine("AMX", "4")
        _client.AddLine("NS", "2")
        ' The first edit button is on the AMX line. Editing moves its item, batch and quantity
        ' back into the entry row and leaves only NS in the total, shown unformatted as "70".
        _client.PostBack(Regex.Match(_client.Html, "name=""([^""]+DietListingimgEdit)""").Groups(1).Value)
        Dim _prefix = _client.EntryRow()
        Assert.Equal("Amoxicillin 250mg Cap", _client.Fields(_prefix & "txt_MedList"))
        Assert.Equal("A201", _client.Fields(_prefix & "txt_batch"))
        Assert.Equal("4", _client.Fields(_prefix & "txt_IssueQty"))
        Assert.Equal("70", _client.Div("div_amount"))
        _client.Fields(_prefix & "txt_IssueQty") = "2"
        ' Adding again with quantity 2 gives 12.00 beside NS's 70.00, for a total of 82.00.
        _client.PostBack(_prefix & "StoreReqImagebtnAdd")
        Assert.Equal({"2", "2"}, _client.Lines("hdnissueqty"))
        Assert.Equal({"12.00", "70.00"}, _client.Lines("hdnamount"))
        Assert.Equal("82.00", _client.Div("div_amount"))
        ' Saving and then viewing shows the strip size, MRP type and MRP stored for each line.
        _client.ViewEntry(_client.SaveEntry("Edited"))
        Assert.Equal({"10", "1"}, _client.Lines("hidstrip"))
        Assert.Equal({"B", "U"}, _client.Lines("hidItcMrptype"))
        Assert.Equal({"150.0000", "40.0000"}, _client.Lines("hidItnMrp"))
    End Sub

    <Fact>
    Public Sub DeleteRowRemovesTheLineAndSumsAgain()
        Dim _client = SiteClient.SignedIn()
        _client.AddLine("PCM", "3")
        _client.AddLine("NS", "2")
        ' The first delete button removes the PCM line. The total falls to NS's 70.00, and the
        ' text beside the remaining line's hdn_CSSD field reads 1.
        _client.PostBack(Regex.Match(_client.Html, "name=""([^""]+DietListingimgDelete)""").Groups(1).Value)
        Assert.Equal({"IT003"}, _client.Lines("hdnMedCode"))
        Assert.Equal("70.00", _client.Div("div_amount"))
        Assert.Equal("1", Regex.Match(_client.Html, "\$hdn_CSSD""[^>]*>\s*(\S+)\s*</td>").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub ClearTxtEmptiesTheEntryRow()
        Dim _client = SiteClient.SignedIn()
        _client.PickBatch("PCM")
        _client.Fields(_client.EntryRow() & "txt_IssueQty") = "2"
        _client.PostBack(_client.EntryRow() & "StoreReqImagebtnClear")
        ' Reads the entry row's prefix again from the page returned by the clear before checking
        ' that each field is empty.
        For Each _field In {"txt_ItemAlias", "txt_MedList", "hdnFooterMedCode", "txt_batch", "txt_QOH", "txt_Rate", "txt_type", "txt_IssueQty"}
            Assert.Equal("", _client.Fields(_client.EntryRow() & _field))
        Next
    End Sub
End Class
