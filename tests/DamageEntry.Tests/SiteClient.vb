Imports System.Text.Json

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the running site over HTTP as a browser does: a session, the page's form fields, postbacks and page methods.</summary>
Public Class SiteClient
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/Indent/DamageMedicine.aspx"
    Public Shared ReadOnly Today As String = Date.Today.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    Public ReadOnly Http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(BaseUrl)}
    Public Fields As New Dictionary(Of String, String)
    Public Html As String

    ''' <summary>Signs in through the sign-in stand-in, which returns to the page.</summary>
    Public Shared Function SignedIn(Optional outlet As String = "OP01", Optional query As String = "") As SiteClient
        Dim _client As New SiteClient
        _client.Load(_client.Http.PostAsync("/SignIn.axd", New FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"User", "U01"}, {"Outlet", outlet}, {"PharmacyOutlet", "OP02"}, {"ReturnUrl", PagePath & query}})).Result)
        Return _client
    End Function

    Public Sub Load(response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
        Fields.Clear()
        For Each _input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim _type = Attr(_input.Value, "type")
            If _type = "text" OrElse _type = "hidden" Then Fields(Attr(_input.Value, "name")) = If(Attr(_input.Value, "value"), "")
        Next
        For Each _area As Match In Regex.Matches(Html, "<textarea name=""([^""]+)""[^>]*>([^<]*)</textarea>")
            Fields(_area.Groups(1).Value) = WebUtility.HtmlDecode(_area.Groups(2).Value).TrimStart(vbCr, vbLf)
        Next
    End Sub

    Shared Function Attr(tag As String, name As String) As String
        Dim _m = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(_m.Success, WebUtility.HtmlDecode(_m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>Posts the form back through a control: an image button's click, a submit button, or __doPostBack's target.</summary>
    Public Sub PostBack(control As String)
        Dim _form As New Dictionary(Of String, String)(Fields)
        Select Case Attr(Regex.Match(Html, "<input [^>]*name=""" & Regex.Escape(control) & """[^>]*>").Value, "type")
            Case "image" : _form(control & ".x") = "5" : _form(control & ".y") = "5"
            Case "submit" : _form(control) = ""
            Case Else : _form("__EVENTTARGET") = control
        End Select
        Load(Http.PostAsync(PagePath, New FormUrlEncodedContent(_form)).Result)
    End Sub

    Public Function PageMethod(name As String, json As String) As String
        Dim _response = Http.PostAsync(PagePath & "/" & name, New StringContent(json, Text.Encoding.UTF8, "application/json")).Result
        Return JsonDocument.Parse(_response.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").ToString()
    End Function

    ''' <summary>The name prefix of the grid's entry row.</summary>
    Public Function EntryRow() As String
        Return Regex.Match(Html, "name=""(RptrDeptIssueTable\$ctl\d+\$)StoreReqImagebtnAdd""").Groups(1).Value
    End Function

    ''' <summary>Looks the item up with BindBatch and takes the batch row's fields into the entry row, as a click on the row does.</summary>
    Public Sub PickBatch(code As String, Optional row As Integer = 0)
        Dim _row = Regex.Matches(PageMethod("BindBatch", "{""itemCode"":""" & code & """}"), "<tr title=.*?</tr>")(row).Value
        Dim _prefix = EntryRow()
        Fields(_prefix & "txt_ItemAlias") = code
        For Each _pair In {"txt_MedList hdn_itc_Desc", "hdnFooterMedCode hdn_it_code", "txt_batch hdn_batch", "hid_batch hdn_batch", "txt_QOH hdn_qoh",
                           "txt_Rate hdn_prate", "hid_purrate hdn_prate", "txt_type hdn_purtype", "hdn_Breakable hdn_breakable", "hdn_BreakQty hdn_breakqty",
                           "hdn_ItnStrip hdn_itnstrip", "hdn_ItnPack hdn_itnpack", "hdn_ItnLoose hdn_itnloose", "hid_Doctype hdn_itcDoctypeval",
                           "hid_docno hdn_itcdocnoval", "hid_itcSlno hdn_itcSlno", "hid_MrpType hdn_mrptype", "hidMrp hdn_itnMrp", "hid_mccode hdn_mcCode",
                           "hid_txcode hdn_txCode"}
            Fields(_prefix & _pair.Split(" ")(0)) = WebUtility.HtmlDecode(Regex.Match(_row, "id='" & _pair.Split(" ")(1) & "' value='([^']*)'").Groups(1).Value)
        Next
    End Sub

    Public Sub AddLine(code As String, qty As String, Optional row As Integer = 0)
        PickBatch(code, row)
        Fields(EntryRow() & "txt_IssueQty") = qty
        PostBack(EntryRow() & "StoreReqImagebtnAdd")
    End Sub

    ''' <summary>The QOH of the item's batch, as BindBatch shows it.</summary>
    Public Function Qoh(code As String, Optional row As Integer = 0) As Decimal
        Return Decimal.Parse(Regex.Matches(PageMethod("BindBatch", "{""itemCode"":""" & code & """}"), "id='hdn_qoh' value='([^']*)'")(row).Groups(1).Value)
    End Function

    ''' <summary>The values of one hidden field of each grid line.</summary>
    Public Function Lines(field As String) As List(Of String)
        Return Fields.Where(Function(f) Regex.IsMatch(f.Key, "^RptrDeptIssueTable\$ctl\d+\$" & field & "$")).Select(Function(f) f.Value).ToList()
    End Function

    Public Function Div(id As String) As String
        Return Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value.Trim()
    End Function

    ''' <summary>Saves an entry of the lines given and returns its number.</summary>
    Public Function SaveEntry(description As String, ParamArray lines() As String) As String
        For Each _line In lines
            AddLine(_line.Split(" ")(0), _line.Split(" ")(1))
        Next
        Fields("txt_desc") = description
        Dim _dmNo = Fields("txt_sl")
        PostBack("SaveButton")
        Assert.Contains("Data Saved Successfully", Html)
        Return _dmNo
    End Function

    ''' <summary>Searches the earlier entries for the number and clicks its view button.</summary>
    Public Sub ViewEntry(dmNo As String)
        Fields("txtDocId") = dmNo
        PostBack("btnSearch")
        PostBack(Regex.Match(Html, "<tr>\s*<td class=''>\s*\d+\s*</td>\s*<td class=''>\s*" & dmNo & "\s*</td>.*?name=""([^""]+ListingimgEdit)""",
                             RegexOptions.Singleline).Groups(1).Value)
    End Sub
End Class
