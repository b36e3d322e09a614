Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

''' <summary>
''' Records stock written off as damaged at one outlet. The repeater's footer is the entry row:
''' AddRow validates and prices a line, EditRow copies a line back into the footer, and DeleteRow
''' drops one. Page fields reset on every request, so the list of lines lives only in each repeater
''' row's hidden inputs, and every command rebuilds a DataTable from them before binding again.
''' SaveButton hands the rows to IndentBLL.SaveDamageMedicine, and the history list opens a saved
''' entry for viewing, printing or cancelling.
''' </summary>
Public Class Indent_DamageMedicine
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Columns-only table for the empty repeater, later replaced by the history or entry query
    ''' result. Like every field here, it starts fresh on each request.
    ''' </summary>
    Dim _dt As New DataTable
    Dim _genfun As New GenFunction
    ''' <summary>
    ''' Text and parsed bounds of the history date range; a failed or skipped parse leaves Fdate or
    ''' Tdate at Date.MinValue.
    ''' </summary>
    Dim strFdate, StrTdate As String
    Dim Fdate, Tdate As Date
    ''' <summary>
    ''' Filled only on the first load. Later requests read the places from hidDecimal, since this
    ''' field does not survive a postback.
    ''' </summary>
    Dim decimalCount As Decimal
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs first, so a signed-out user is redirected before any session value is read.
        _genfun.CheckSession()

        ' The settings are read once; storing the places in hidden fields carries them to every
        ' later postback without another query.
        If Not IsPostBack Then
            Dim HDTO As New HospitalDto, Hobj As New HospitalBLL, H_Criteria As New Criteria
            HDTO = Hobj.Retrieve(H_Criteria).ElementAtOrDefault(0)   'Hospital Settings
            ' Zero means not set: a HospitalDecimal of 0 gives 2 places, and a value of 3 keeps 3.
            decimalCount = IIf(Convert.ToDecimal(HDTO.HospitalDecimal) = 0, 2, Convert.ToDecimal(HDTO.HospitalDecimal)) 'Decimal places according to hospital setting
            hidDecimal.Value = decimalCount
            ' Same rule for rates and MRP, with 3 places when the setting is 0.
            hidInvDecimal.Value = IIf(Convert.ToDecimal(HDTO.Hon_Inventorydecimal) = 0, 3, Convert.ToDecimal(HDTO.Hon_Inventorydecimal))
            _LoadData()
        Else
            ' Startup scripts registered on earlier requests do not run again, so ShowDate is
            ' registered on each postback.
            _genfun.RunScript(Page, "ShowDate();", False)
        End If

    End Sub
    ''' <summary>
    ''' Puts the page into the new-entry state: the last four days as the history range, the outlet
    ''' name, an empty line list, the next damage number and a refreshed history. It is called on
    ''' first load and again after a save, so everything left from the saved entry is reset.
    ''' </summary>
    Sub _LoadData()
        _genfun.RunScript(Page, "setPageNation();", False)
        SaveButton.Visible = True
        BtnCancel.Visible = False
        ' The range runs from four days before today to today, e.g. from the 6th to the 10th, in
        ' the dd/MM/yyyy form that FillDamageEntryHistory parses back.
        txtFDate.Value = _genfun.GetDateString(DateTime.Today.Date.AddDays(-4), "dd/MM/yyyy")
        txtTDate.Value = _genfun.GetDateString(DateTime.Today.Date, "dd/MM/yyyy")
        Dim outletcode As String
        ' With Module=PB, the pharmacy outlet's session values are copied into the indent ones, so
        ' the batch lookup, the history and the save all act on the pharmacy outlet. Otherwise the
        ' indent outlet already in the session is used as it is.
        If Len(Request("Module")) > 0 AndAlso Request("Module") = "PB" Then
            outletcode = Session("PHCode")
            Session("IndentOutletCode") = Session("PHCode")
            Session("HoName") = Session("HoCode")
            Session("IndentOutletName") = Session("PHOUTLET")
            txtoutlet.Value = Session("IndentOutletName")
        Else
            txtoutlet.Value = Session("IndentOutletName")
        End If
        ' Order matters: the dates set above must be in place before FillDamageEntryHistory reads
        ' them.
        LoadRepeater()
        ClientSideJavaScriptExecute()
        LoadPageInitData()      'File Serial Number load
        FillDamageEntryHistory()
    End Sub


    ''' <summary>
    ''' Page method called from browser script. Being Shared, it has no page instance or controls,
    ''' so it reads the outlet from the session through HttpContext.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function BindBatch(ByVal itemCode As String) As String
        Dim _genFun As GenFunction = New GenFunction, _IndentBLL As IndentBLL = New IndentBLL
        Dim _dtData = New DataTable
        Try
            ' A signed-out caller is redirected, as on the page.
            _genFun.CheckSession()

            ' The outlet is whatever _LoadData last put in the session's IndentOutletCode.
            _dtData = _IndentBLL.GetBatchList(itemCode, System.Web.HttpContext.Current.Session("IndentOutletCode"))
            ' Builds an HTML table with one row per batch, in the query's expiry order; clicking a
            ' row calls getItemDetails with that row. An empty result gives the not-found message
            ' instead.
            If Not IsNothing(_dtData) AndAlso _dtData.Rows.Count > 0 Then
                Dim _strHTML As String
                _strHTML = "    <table width='100%'  border='0' cellspacing='0' cellpadding='4' class='CommonTable' id='tblIpList' >"
                _strHTML += "    <thead>"
                _strHTML += "      <tr>"
                _strHTML += "        <th>Sl#</th>"
                _strHTML += "        <th>Batch </th>"
                _strHTML += "<th>Expiry Date</th>"
                _strHTML += "<th align='right'>Rate</th>"
                _strHTML += "<th style ='display:none'>DocNo</th>"
                _strHTML += "        <th></th>"
                _strHTML += "<th align='right'>Qty.</th>"
                _strHTML += "      </tr>"
                _strHTML += "     </thead>"
                _strHTML += "     <tbody >"

                For i As Integer = 0 To _dtData.Rows.Count - 1
                    _strHTML += "<tr title='Click on  the row to select Batch' onclick='getItemDetails(this);' >"
                    _strHTML &= "<td>"
                    ' The visible cells show the serial, batch, expiry and rate; the document
                    ' number cell is hidden.
                    _strHTML &= _dtData.Rows(i).Item("lblSlNo")
                    _strHTML += "</td>"
                    _strHTML &= "<td>"
                    _strHTML &= _dtData.Rows(i).Item("batch")
                    _strHTML &= " </td>"
                    _strHTML &= "<td>"
                    _strHTML &= _dtData.Rows(i).Item("Itd_Expdate")
                    _strHTML += "</td>"
                    _strHTML &= "<td align='right'>"
                    _strHTML &= _dtData.Rows(i).Item("Itn_Prate")
                    _strHTML += "</td>"
                    _strHTML &= "<td style ='display:none'>"
                    _strHTML &= _dtData.Rows(i).Item("ITC_DOCNO")
                    _strHTML += "</td>"
                    _strHTML += "<td>"
                    ' The hidden inputs carry the batch's stock fields to the browser. Values are
                    ' HTML-encoded, so a quote in, say, a batch number cannot end the value
                    ' attribute early. The same ids repeat on every row, so they name a field
                    ' within the clicked row, not a unique element.
                    _strHTML &= "<input type='hidden' id='hdnslno' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("lblSlNo")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_mcCode' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("mc_code")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_mcc_desc' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("mcc_desc")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_it_code' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("it_code")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itc_Desc' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("itc_desc")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_batch' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("batch")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_qoh' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_Qty")) & "'/>"

                    _strHTML &= "<input type='hidden' id='hdn_itcDoctypeval' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("itc_doctype")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itcdocnoval' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("itc_docno")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itcSlno' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("itc_slno")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_breakable' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("ITC_BREAKABLE")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_breakqty' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("ITN_BREAKQTY")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itnstrip' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_Strip")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itnpack' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_Pack")) & "'/>"

                    _strHTML &= "<input type='hidden' id='hdn_mrptype' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itc_Mrptype")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itnloose' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_loose")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_itnMrp' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_Mrp")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_mcCode' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("mc_code")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_txCode' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("tx_Code")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_purtype' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("itc_purtype")) & "'/>"
                    _strHTML &= "<input type='hidden' id='hdn_prate' value='" & HttpUtility.HtmlEncode(_dtData.Rows(i).Item("Itn_Prate")) & "'/>"

                    _strHTML &= "<td align='right'>"
                    _strHTML &= _dtData.Rows(i).Item("Itn_Qty")
                    _strHTML &= " </td>"
                    _strHTML += "<td> "
                    _strHTML += "</tr>"
                Next
                _strHTML += "</table>"
                Return _strHTML
            Else
                Return "<div style='margin-top:10px' class='cssNoContent'>Item Details Not Found.</div>"
            End If
        Catch ex As Exception
            ' Errors are logged with the method name and request URL, and Nothing is returned, so
            ' the browser receives no table.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Registered in this order, the scripts run in this order after the response loads.
    ''' </summary>
    Sub ClientSideJavaScriptExecute()

        Dim objGenFunc As GenFunction = New GenFunction

        objGenFunc.RunScript(Me, " pageLoadBaseJquery();", False)
        objGenFunc.RunScript(Me, " ResetRepeater();", False)
        objGenFunc.RunScript(Me, "setPageNation();", False)
        objGenFunc.RunScript(Me, "keyCodeEnterFocusNext();", False)
    End Sub
    ''' <summary>
    ''' Binds a table with the line columns and no rows. This leaves the repeater with no item rows,
    ''' so Items.Count is 0 and Save refuses until a line is added.
    ''' </summary>
    Public Sub LoadRepeater()



        '' Add columns 
        _dt.Columns.Add("slno")
        _dt.Columns.Add("ItemSlno")
        _dt.Columns.Add("DbSerialNo")
        _dt.Columns.Add("item")
        _dt.Columns.Add("batch")
        _dt.Columns.Add("qoh")
        _dt.Columns.Add("rate")
        _dt.Columns.Add("issueqty")
        _dt.Columns.Add("looseqty")
        ''for store posting
        _dt.Columns.Add("Medcode")
        _dt.Columns.Add("qohloose")
        _dt.Columns.Add("breakable")
        _dt.Columns.Add("breakqty")
        _dt.Columns.Add("itnstrip")
        _dt.Columns.Add("itnpack")
        _dt.Columns.Add("doctype")
        _dt.Columns.Add("docno")
        _dt.Columns.Add("itcslno")

        _dt.Columns.Add("mrptype")
        _dt.Columns.Add("itnmrp")

        _dt.Columns.Add("mccode")
        _dt.Columns.Add("txcode")

        _dt.Columns.Add("type")
        _dt.Columns.Add("amount")
        _dt.Columns.Add("itemalias")

        RptrDeptIssueTable.DataSource = _dt
        RptrDeptIssueTable.DataBind()
    End Sub

    ''' <summary>
    ''' Sets the header of a new entry: today's date and the next number from GetDamageMedDM_No,
    ''' plus an empty description and total. Only Save is shown, not Cancel or Print.
    ''' </summary>
    Sub LoadPageInitData()
        div_date.InnerText = _genfun.GetDateString(System.DateTime.Now, "dd/MM/yyyy")
        txt_sl.Value = New IndentBLL().GetDamageMedDM_No()
        ' SaveData sends hdn_dmno, not the visible box, as the entry number. Viewing an entry
        ' changes txt_sl but not hdn_dmno, so a new save still uses the number fetched here.
        hdn_dmno.Value = txt_sl.Value
        txt_desc.Value = ""
        div_amount.InnerText = ""
        btnPrint.Visible = False
        SaveButton.Visible = True
        BtnCancel.Visible = False
    End Sub

    ''' <summary>
    ''' Handles the line commands. No line list is kept between requests, so each case rebuilds dt
    ''' from the hidden inputs of the rendered rows and binds it back. The footer item is where a
    ''' line is entered and edited, and the scripts at the end run after every command.
    ''' </summary>
    Protected Sub RptrDeptIssueTable_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptrDeptIssueTable.ItemCommand
        Dim dt As New DataTable
        Dim itemSlno As Integer = 0
        Dim rowvalue As Integer = 0
        Dim dr As DataRow

        Dim _genfun As New GenFunction
        Dim dec As Double = 0

        ''for store posting
        dt.Columns.Add("slno")
        dt.Columns.Add("ItemSlno")
        dt.Columns.Add("DbSerialNo")
        dt.Columns.Add("item")
        dt.Columns.Add("MedCode")
        dt.Columns.Add("batch")
        dt.Columns.Add("qoh")
        dt.Columns.Add("qohloose")
        dt.Columns.Add("rate")
        dt.Columns.Add("issueqty")
        dt.Columns.Add("breakable")
        dt.Columns.Add("breakqty")
        dt.Columns.Add("itnstrip")
        dt.Columns.Add("itnpack")
        dt.Columns.Add("doctype")
        dt.Columns.Add("docno")
        dt.Columns.Add("itcslno")

        dt.Columns.Add("mrptype")
        dt.Columns.Add("itnmrp")
        dt.Columns.Add("mccode")
        dt.Columns.Add("txcode")
        dt.Columns.Add("itemcode")
        dt.Columns.Add("type")
        dt.Columns.Add("amount")
        dt.Columns.Add("itemalias")
        dt.Columns.Add("CSSD")
        Select Case e.CommandName
            Case "AddRow"


                Dim row_no As Integer
                Dim _oFootctrl As Control
                ' The repeater's last child is the footer item, and its inputs are looked up from
                ' it.
                _oFootctrl = RptrDeptIssueTable.Controls(RptrDeptIssueTable.Controls.Count - 1).Controls(0)
                Dim qty As Decimal

                Dim qoh As Decimal


                ' Both the text and the hidden code must be filled: text typed without picking
                ' from the list leaves the code empty and is refused.
                If CType(_oFootctrl.FindControl("txt_MedList"), HtmlInputText).Value.Length = 0 Or CType(_oFootctrl.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value.Length = 0 Then 'Verify the item was picked from the list
                    _genfun.RunScript(Me, "ShowError('Warning','Select any Item');", False)
                    CType(_oFootctrl.FindControl("txt_MedList"), HtmlInputText).Focus()
                    _genfun.RunScript(Me, "ResetRepeater();", False)
                    Exit Sub
                ElseIf CType(_oFootctrl.FindControl("txt_batch"), HtmlInputText).Value.Length = 0 Or CType(_oFootctrl.FindControl("hid_batch"), HtmlInputHidden).Value.Length = 0 Then  'Verify a batch was picked
                    _genfun.RunScript(Me, "ShowError('Warning','Please Select Batch#');", False)
                    CType(_oFootctrl.FindControl("txt_batch"), HtmlInputText).Focus()
                    _genfun.RunScript(Me, "ResetRepeater();", False)
                    Exit Sub
                ElseIf Not IsNumeric(CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Value.Trim) Then
                    _genfun.RunScript(Me, "ShowError('Warning','Enter Quantity');", False)
                    CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Focus()
                    _genfun.RunScript(Me, "ResetRepeater();", False)
                    Exit Sub
                Else
                    qty = CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Value.Trim
                    ' A quantity of 0 gets the enter-quantity message, and a negative value gets
                    ' the greater-than-zero one.
                    If qty = 0 Then
                        _genfun.RunScript(Me, "ShowError('Warning','Enter Quantity');", False)
                        CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Focus()
                        _genfun.RunScript(Me, "ResetRepeater();", False)
                        Exit Sub

                    ElseIf qty <= 0 Then
                        _genfun.RunScript(Me, "ShowError('Warning','Quantity should be greater than Zero');", False)
                        CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Focus()
                        _genfun.RunScript(Me, "ResetRepeater();", False)
                        Exit Sub
                    Else

                        ' The damaged quantity may not exceed the quantity on hand: 12 against 10
                        ' on hand is refused, while 10 is accepted.
                        qoh = CType(_oFootctrl.FindControl("txt_QOH"), HtmlInputText).Value.Trim
                        If qty > qoh Then
                            _genfun.RunScript(Me, "ShowError('Warning','Quantity should be less than or equal to Qty on Hand');", False)
                            CType(_oFootctrl.FindControl("txt_IssueQty"), HtmlInputText).Focus()
                            _genfun.RunScript(Me, "ResetRepeater();", False)
                            Exit Sub
                        End If
                    End If

                End If
                _oFootctrl = Nothing
                With RptrDeptIssueTable
                    ' Copies every rendered row into dt in order, numbering slno 1, 2, ... afresh.
                    ' Rate and MRP are reformatted to the inventory places and amount to the
                    ' hospital places, so a rate of 12.5 with 3 places becomes 12.500.
                    dt.Clear()
                    For row_no = 0 To RptrDeptIssueTable.Items.Count - 1

                        dr = dt.NewRow()
                        rowvalue = rowvalue + 1
                        dr("slno") = rowvalue
                        dr("ItemSlno") = CType(.Items(row_no).FindControl("hdnItemId"), HtmlInputHidden).Value
                        dr("DbSerialNo") = CType(.Items(row_no).FindControl("hdnDBSerialNo"), HtmlInputHidden).Value
                        dr("item") = CType(.Items(row_no).FindControl("hdnItem"), HtmlInputHidden).Value
                        dr("batch") = CType(.Items(row_no).FindControl("hdnbatch"), HtmlInputHidden).Value
                        dr("MedCode") = CType(.Items(row_no).FindControl("hdnMedCode"), HtmlInputHidden).Value
                        dr("qoh") = CType(.Items(row_no).FindControl("hdnqoh"), HtmlInputHidden).Value
                        dr("rate") = FormatNumber(Val(CType(.Items(row_no).FindControl("hdnrate"), HtmlInputHidden).Value), hidInvDecimal.Value)
                        dr("issueqty") = CType(.Items(row_no).FindControl("hdnissueqty"), HtmlInputHidden).Value
                        dr("breakable") = CType(.Items(row_no).FindControl("hidbreakable"), HtmlInputHidden).Value
                        dr("breakqty") = CType(.Items(row_no).FindControl("hidbreakqty"), HtmlInputHidden).Value
                        dr("itnstrip") = CType(.Items(row_no).FindControl("hidstrip"), HtmlInputHidden).Value
                        dr("itnpack") = CType(.Items(row_no).FindControl("hidpack"), HtmlInputHidden).Value
                        dr("doctype") = CType(.Items(row_no).FindControl("hidItcDoctype"), HtmlInputHidden).Value
                        dr("docno") = CType(.Items(row_no).FindControl("hiditcDocno"), HtmlInputHidden).Value
                        dr("itcslno") = CType(.Items(row_no).FindControl("hiditcItcSlno"), HtmlInputHidden).Value
                        dr("mrptype") = CType(.Items(row_no).FindControl("hidItcMrptype"), HtmlInputHidden).Value
                        dr("itnmrp") = FormatNumber(Val(CType(.Items(row_no).FindControl("hidItnMrp"), HtmlInputHidden).Value), hidInvDecimal.Value)

                        dr("mccode") = CType(.Items(row_no).FindControl("hidMcCode"), HtmlInputHidden).Value
                        dr("txcode") = CType(.Items(row_no).FindControl("hidTxCode"), HtmlInputHidden).Value

                        dr("amount") = FormatNumber(Val(CType(.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value), hidDecimal.Value)
                        dr("itemalias") = CType(.Items(row_no).FindControl("hiditemalias"), HtmlInputHidden).Value

                        dr("type") = CType(.Items(row_no).FindControl("hdntype"), HtmlInputHidden).Value
                        dr("CSSD") = CType(.Items(row_no).FindControl("hdn_CSSD"), HtmlInputHidden).Value
                        ' Ends holding the last row's ItemSlno. Rows keep their order and new ones
                        ' go last, so a new line gets one more than any before it: rows 1, 3 and 4
                        ' give 5, and an empty list gives 1.
                        itemSlno = dr("ItemSlno")

                        dt.Rows.Add(dr)

                    Next
                End With
                Dim _oFControl As Control
                _oFControl = RptrDeptIssueTable.Controls(RptrDeptIssueTable.Controls.Count - 1).Controls(0)

                ' A filled hidFootItemSlno means EditRow put an existing line in the footer. dr
                ' then points at that row of dt and is updated in place, instead of a new row
                ' being made.
                If dt.Select("ItemSlno='" & CType(_oFControl.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").Count <> 0 Then
                    dr = dt.Select("ItemSlno='" & CType(_oFControl.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").FirstOrDefault

                Else
                    ' For a new line, an item and batch already listed are refused; otherwise the
                    ' row is numbered after the existing ones.
                    If dt.Select("MedCode='" & CType(_oFControl.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value & "'and batch='" & CType(_oFControl.FindControl("hid_batch"), HtmlInputHidden).Value & "' ").Count = 0 Then
                        dr = dt.NewRow
                        rowvalue = rowvalue + 1
                        dr("SlNo") = rowvalue
                        dr("ItemSlno") = itemSlno + 1

                    Else
                        _genfun.RunScript(Me, "ShowError('Warning','Request Already Added');", False)
                        CType(_oFControl.FindControl("txt_MedList"), HtmlInputText).Focus()
                        _genfun.RunScript(Me, "ResetRepeater()", False)
                        Exit Sub
                    End If

                End If

                Dim breakables As String = CType(_oFControl.FindControl("hdn_Breakable"), HtmlInputHidden).Value
                Dim itnloose As String = CType(_oFControl.FindControl("hdn_ItnLoose"), HtmlInputHidden).Value
                Dim reqquantity As String = CType(_oFControl.FindControl("txt_IssueQty"), HtmlInputText).Value
                Dim qohs As String = CType(_oFControl.FindControl("txt_QOH"), HtmlInputText).Value
                If Val(reqquantity) > Val(qohs) Then
                    _genfun.RunScript(Me, "ShowError('Warning','Stock Not Found ');", False)
                    CType(_oFControl.FindControl("txt_IssueQty"), HtmlInputText).Focus()
                    Exit Sub
                End If
                ' Copies the footer fields into the row, whether it is the new one or the edited
                ' one.
                dr("DbSerialNo") = CType(_oFControl.FindControl("hidFooterDbSerialNo"), HtmlInputHidden).Value
                dr("item") = CType(_oFControl.FindControl("txt_MedList"), HtmlInputText).Value
                dr("batch") = CType(_oFControl.FindControl("txt_batch"), HtmlInputText).Value
                dr("MedCode") = CType(_oFControl.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value
                dr("qoh") = CType(_oFControl.FindControl("txt_QOH"), HtmlInputText).Value
                dr("rate") = FormatNumber(Val(CType(_oFControl.FindControl("txt_Rate"), HtmlInputText).Value), hidInvDecimal.Value)
                dr("issueqty") = CType(_oFControl.FindControl("txt_IssueQty"), HtmlInputText).Value
                dr("breakable") = CType(_oFControl.FindControl("hdn_Breakable"), HtmlInputHidden).Value
                dr("breakqty") = CType(_oFControl.FindControl("hdn_BreakQty"), HtmlInputHidden).Value
                dr("itnstrip") = CType(_oFControl.FindControl("hdn_ItnStrip"), HtmlInputHidden).Value
                dr("itnpack") = CType(_oFControl.FindControl("hdn_ItnPack"), HtmlInputHidden).Value
                dr("doctype") = CType(_oFControl.FindControl("hid_Doctype"), HtmlInputHidden).Value
                dr("docno") = CType(_oFControl.FindControl("hid_docno"), HtmlInputHidden).Value
                dr("itcslno") = CType(_oFControl.FindControl("hid_itcSlno"), HtmlInputHidden).Value
                dr("mrptype") = CType(_oFControl.FindControl("hid_MrpType"), HtmlInputHidden).Value
                dr("itnmrp") = FormatNumber(Val(CType(_oFControl.FindControl("hidMrp"), HtmlInputHidden).Value), hidInvDecimal.Value)

                dr("mccode") = CType(_oFControl.FindControl("hid_mccode"), HtmlInputHidden).Value
                dr("txcode") = CType(_oFControl.FindControl("hid_txcode"), HtmlInputHidden).Value

                dr("type") = CType(_oFControl.FindControl("txt_type"), HtmlInputText).Value
                dr("itemalias") = CType(_oFControl.FindControl("txt_ItemAlias"), HtmlInputText).Value
                dr("CSSD") = CType(_oFControl.FindControl("hdnCSSD"), HtmlInputHidden).Value
                If CDbl(reqquantity) > 0 Then
                    ' Prices the line from the purchase rate. A blank strip or pack in the footer
                    ' falls back to the page-level hidden values.
                    Dim rate As String = CType(_oFControl.FindControl("hid_purrate"), HtmlInputHidden).Value
                    Dim quantity As String = CType(_oFControl.FindControl("txt_IssueQty"), HtmlInputText).Value
                    Dim strip As String = CType(_oFControl.FindControl("hdn_ItnStrip"), HtmlInputHidden).Value
                    Dim pack As String = CType(_oFControl.FindControl("hdn_ItnPack"), HtmlInputHidden).Value
                    If strip = "" Then
                        strip = hdn_ItnStrip1.Value
                    End If
                    If pack = "" Then
                        pack = hdn_Itnpack1.Value
                    End If
                    ' The type decides the unit the rate is for. No: rate times quantity, 2.5 × 4
                    ' = 10. Box: rate divided by strip and by pack, then times quantity, 120 / 10
                    ' / 4 × 5 = 15. Any other type: rate divided by pack, then times quantity, 120
                    ' / 10 × 3 = 36.
                    If CType(_oFControl.FindControl("txt_type"), HtmlInputText).Value = "No" Then
                        dec = Val(rate) * Val(quantity)
                    ElseIf CType(_oFControl.FindControl("txt_type"), HtmlInputText).Value = "Box" Then
                        ' A strip or pack that is still blank counts as 1. Val of a blank is 0,
                        ' and dividing by it would give an infinite or undefined amount.
                        If pack = "" Then
                            pack = 1
                        End If
                        If strip = "" Then
                            strip = 1
                        End If
                        dec = (Val(rate) / Val(strip) / Val(pack)) * Val(quantity)
                    Else
                        If pack = "" Then
                            pack = 1
                        End If
                        dec = (Val(rate) / Val(pack)) * Val(quantity)
                    End If
                End If
                ' The line amount is shown to the hospital places and added to the running total:
                ' 15.00 plus 36 shows 51.00.
                dr("amount") = FormatNumber(dec, hidDecimal.Value)
                div_amount.InnerText = FormatNumber(Val(div_amount.InnerText) + dec, hidDecimal.Value)


                ' An edited row is already in dt with this item and batch, so the test finds it
                ' and the row is not added twice. A new row passes, having cleared the duplicate
                ' check above.
                If dt.Select("MedCode='" & CType(_oFControl.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value.Trim & "' and batch='" & CType(_oFControl.FindControl("txt_batch"), HtmlInputText).Value.Trim & "'  ").Count = 0 Then
                    dt.Rows.Add(dr)

                End If
                _oFControl = Nothing
                ''code modified for enabling focus issues related to record addition
                _genfun.RunScript(Me, "disableReqFromList();", False)

                ' Binding dt recreates the item rows, whose hidden inputs are what the next
                ' command and SaveData read back.
                dt.AcceptChanges()
                RptrDeptIssueTable.DataSource = dt
                RptrDeptIssueTable.DataBind()
                RptrDeptIssueTable.Controls(RptrDeptIssueTable.Controls.Count - 1).Controls(0).FindControl("txt_MedList").Focus()

            ' Disables every row's edit button, so one line is edited at a time. The line whose
            ' hdnItemId equals the command argument is copied into the footer, including
            ' hidFootItemSlno, which makes the next AddRow update that line. dt is not bound here,
            ' so the listed rows stay as they are.
            Case "EditRow"


                With RptrDeptIssueTable
                    dt.Clear()
                    Dim _oimgbutton As ImageButton
                    For row_no As Integer = 0 To RptrDeptIssueTable.Items.Count - 1

                        _oimgbutton = CType(RptrDeptIssueTable.Items(row_no).FindControl("DietListingimgEdit"), ImageButton)
                        _oimgbutton.Enabled = False

                        If e.CommandArgument = CType(.Items(row_no).FindControl("hdnItemId"), HtmlInputHidden).Value Then

                            Dim _orow As Control
                            _orow = RptrDeptIssueTable.Controls(RptrDeptIssueTable.Controls.Count - 1).Controls(0)
                            CType(_orow.FindControl("hid_Doctype"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcDoctype"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_docno"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcDocno"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_itcSlno"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcItcSlno"), HtmlInputHidden).Value

                            CType(_orow.FindControl("hidFootItemSlno"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnItemId"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hidFooterDbSerialNo"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnDBSerialNo"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_mccode"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidMcCode"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_txcode"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidTxCode"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_MedList"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnItem"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnMedCode"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_batch"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnbatch"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_QOH"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqoh"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdn_ItnPack"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidpack"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdn_ItnStrip"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidstrip"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdn_BreakQty"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidbreakqty"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_MrpType"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcMrptype"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hidMrp"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItnMrp"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_Rate"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnrate"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_IssueQty"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnissueqty"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdn_Breakable"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidbreakable"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdn_ItnLoose"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqohLoose"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_amount"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_ItemAlias"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditemalias"), HtmlInputHidden).Value
                            CType(_orow.FindControl("txt_type"), HtmlInputText).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdntype"), HtmlInputHidden).Value
                            ' The line's rate becomes the purchase rate, so AddRow reprices the
                            ' edited line from it.
                            CType(_orow.FindControl("hid_purrate"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnrate"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hdnCSSD"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdn_CSSD"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_batch"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnbatch"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_docno"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcDocno"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_Doctype"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcDoctype"), HtmlInputHidden).Value
                            CType(_orow.FindControl("hid_itcSlno"), HtmlInputHidden).Value = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcItcSlno"), HtmlInputHidden).Value
                            ' The line's amount leaves the total because AddRow adds the repriced
                            ' amount back: 51 less 36 is 15, and re-adding the line at 48 gives
                            ' 63.
                            div_amount.InnerText = Val(div_amount.InnerText) - Val(CType(_orow.FindControl("txt_amount"), HtmlInputText).Value)
                            _orow = Nothing
                        End If

                    Next

                End With

            ' Rebuilds dt without the line whose hdnItemId equals the command argument. Kept lines
            ' get new slno values but keep their ItemSlno, and the total is summed again from
            ' their amounts rather than reduced. Lines of 10.00, 36.00 and 5.00 with the second
            ' deleted give 15.00, numbered 1 and 2 with ItemSlno 1 and 3.
            Case "DeleteRow"


                With RptrDeptIssueTable
                    dt.Clear()
                    div_amount.InnerText = 0    'Reset the total before summing the remaining items
                    For row_no As Integer = 0 To RptrDeptIssueTable.Items.Count - 1

                        dr = dt.NewRow()
                        dr("ItemSlno") = CType(.Items(row_no).FindControl("hdnItemId"), HtmlInputHidden).Value
                        dr("DbSerialNo") = CType(.Items(row_no).FindControl("hdnDBSerialNo"), HtmlInputHidden).Value
                        dr("item") = CType(.Items(row_no).FindControl("hdnItem"), HtmlInputHidden).Value
                        dr("batch") = CType(.Items(row_no).FindControl("hdnbatch"), HtmlInputHidden).Value
                        dr("MedCode") = CType(.Items(row_no).FindControl("hdnMedCode"), HtmlInputHidden).Value
                        dr("qoh") = CType(.Items(row_no).FindControl("hdnqoh"), HtmlInputHidden).Value
                        dr("rate") = FormatNumber(Val(CType(.Items(row_no).FindControl("hdnrate"), HtmlInputHidden).Value), hidInvDecimal.Value)
                        dr("issueqty") = CType(.Items(row_no).FindControl("hdnissueqty"), HtmlInputHidden).Value
                        dr("breakable") = CType(.Items(row_no).FindControl("hidbreakable"), HtmlInputHidden).Value
                        dr("breakqty") = CType(.Items(row_no).FindControl("hidbreakqty"), HtmlInputHidden).Value
                        dr("itnstrip") = CType(.Items(row_no).FindControl("hidstrip"), HtmlInputHidden).Value
                        dr("itnpack") = CType(.Items(row_no).FindControl("hidpack"), HtmlInputHidden).Value
                        dr("doctype") = CType(.Items(row_no).FindControl("hidItcDoctype"), HtmlInputHidden).Value
                        dr("docno") = CType(.Items(row_no).FindControl("hiditcDocno"), HtmlInputHidden).Value
                        dr("itcslno") = CType(.Items(row_no).FindControl("hiditcItcSlno"), HtmlInputHidden).Value
                        dr("mrptype") = CType(.Items(row_no).FindControl("hidItcMrptype"), HtmlInputHidden).Value
                        dr("itnmrp") = FormatNumber(Val(CType(.Items(row_no).FindControl("hidItnMrp"), HtmlInputHidden).Value), hidInvDecimal.Value)

                        dr("mccode") = CType(.Items(row_no).FindControl("hidMcCode"), HtmlInputHidden).Value
                        dr("txcode") = CType(.Items(row_no).FindControl("hidTxCode"), HtmlInputHidden).Value


                        dr("amount") = FormatNumber(Val(CType(.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value), hidDecimal.Value)
                        dr("itemalias") = CType(.Items(row_no).FindControl("hiditemalias"), HtmlInputHidden).Value

                        dr("type") = CType(.Items(row_no).FindControl("hdntype"), HtmlInputHidden).Value
                        dr("CSSD") = CType(.Items(row_no).FindControl("hdn_CSSD"), HtmlInputHidden).Value
                        If CType(.Items(row_no).FindControl("hdnItemId"), HtmlInputHidden).Value <> e.CommandArgument.ToString Then
                            rowvalue = rowvalue + 1
                            dr("slno") = rowvalue
                            dt.Rows.Add(dr)
                            div_amount.InnerText = Val(div_amount.InnerText) + Val(CType(.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value)
                        End If
                    Next

                    ' The sum is formatted once, at the end, to the hospital places.
                    div_amount.InnerText = FormatNumber(Val(div_amount.InnerText), hidDecimal.Value)

                    dt.AcceptChanges()
                    RptrDeptIssueTable.DataSource = dt
                    RptrDeptIssueTable.DataBind()
                End With

            ' Empties the footer entry fields and the edit key, so the next AddRow adds a new
            ' line; hidFooterDbSerialNo is set to NIL rather than blank.
            Case "ClearTxt"
                Dim _oCtrls As Control
                _oCtrls = RptrDeptIssueTable.Controls(RptrDeptIssueTable.Controls.Count - 1).Controls(0)
                CType(_oCtrls.FindControl("hidFootItemSlno"), HtmlInputHidden).Value = ""
                CType(_oCtrls.FindControl("hidFooterDbSerialNo"), HtmlInputHidden).Value = "NIL"
                CType(_oCtrls.FindControl("txt_MedList"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("hdnFooterMedCode"), HtmlInputHidden).Value = ""
                CType(_oCtrls.FindControl("txt_batch"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_QOH"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_Rate"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_IssueQty"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_type"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_ItemAlias"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("txt_amount"), HtmlInputText).Value = ""
                CType(_oCtrls.FindControl("hdnCSSD"), HtmlInputHidden).Value = ""
                div_amount.InnerText = Val(div_amount.InnerText) - Val(CType(_oCtrls.FindControl("txt_amount"), HtmlInputText).Value)
                div_amount.InnerText = FormatNumber(Val(div_amount.InnerText), hidDecimal.Value)
                _oCtrls = Nothing

        End Select


        ' Partial postbacks do not rerun earlier startup scripts, so the footer reset, focus and
        ' type check are registered after every command. disableReqFromList is registered only
        ' when lines exist.
        _genfun.RunScript(Me, "ResetRepeater();", False)
        If RptrDeptIssueTable.Items.Count > 0 Then
            _genfun.RunScript(Me, "disableReqFromList();", False)
        End If
        _genfun.RunScript(Me, "$('#RptrDeptIssueTable_txt_MedList').focus();", False)
        _genfun.RunScript(Me, "ReqTypeCheck();", False)


    End Sub

    ''' <summary>
    ''' Needs at least one line and a description that is not blank once quotes are removed, so a
    ''' description made only of quotes is refused. On success, the page is reset to a new entry,
    ''' hdnActionState is set to Print and the user is asked whether to print; MsgButton_Click acts
    ''' on the answer.
    ''' </summary>
    Protected Sub SaveButton_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.ServerClick

        If RptrDeptIssueTable.Items.Count = 0 Then
            _genfun.RunScript(Me, "ShowError('Warning','Add Any Item');", False)
        ElseIf txt_desc.Value.Replace("'", "").Trim = "" Then
            _genfun.RunScript(Me, "ShowError('Warning' , 'Enter Description');", False)
            txt_desc.Focus()

        ElseIf SaveData() Then
            ' Deferred, so these run after the other startup scripts.
            _genfun.RunScript(Me, "$('#txt_ItemAlias').attr('disabled');", True)
            _genfun.RunScript(Me, "$('#txt_MedList').attr('disabled');", True)

            _genfun.RunScript(Me, "ShowError('Info','Data Saved Successfully');", False)

            txt_desc.Value = ""
            div_amount.InnerText = ""

            ' _LoadData fetches the next number and refreshes the history, which now includes the
            ' saved entry, dated today.
            _LoadData()
            hdnActionState.Value = "Print"
            _genfun.RunScript(Me, "UserMsgBox('Do you want to print ?','Print Confirmation')", False)
        Else
            _genfun.RunScript(Me, "ShowError('Warning','Cannot Saved');", False)


        End If

    End Sub
    ''' <summary>
    ''' Serves both confirmations, told apart by hdnActionState: Cancel is set by btndelete_Click
    ''' and Print by a save. Both tests run, and the state is not cleared here.
    ''' </summary>
    Protected Sub MsgButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MsgButton.Click
        If hdnActionState.Value = "Cancel" Then

            ' Cancels the entry whose key the view stored in hdn_dmcSlno; IndentBLL returns False
            ' when the entry is already cancelled.
            If Delete() Then 'Deleting the information by making Cancel flag as 1 ( it wont show on any list and further flow)
                _LoadData()
                FillDamageEntryHistory()
                _genfun.RunScript(Me, "ShowError('Info','Data deleted successfully');", False)
            Else
                _genfun.RunScript(Me, "ShowError('Warning','Cannot Cancelled');", False)
            End If
            txt_desc.Focus()
        End If
        If hdnActionState.Value = "Print" Then
            ' SaveDamageMedicine left the saved entry's key in the session, and hdnSerial passes
            ' it to PrintData.
            hdnSerial.Value = Session("_dmcSlno")
            _genfun.RunScript(Me, "PrintData();", True)
        End If
    End Sub

    ''' <summary>
    ''' Lists the outlet's entries in the date range, filtered by number when one is given. Blank
    ''' date text skips the parse, so that bound stays at Date.MinValue.
    ''' </summary>
    Sub FillDamageEntryHistory()

        strFdate = txtFDate.Value
        StrTdate = txtTDate.Value
        If strFdate <> "" Then

            _genfun.ConvertToDate(strFdate, Fdate, "dd/MM/yyyy")
        End If
        If StrTdate <> "" Then

            _genfun.ConvertToDate(StrTdate, Tdate, "dd/MM/yyyy")
        End If
        If txtDocId.Value <> "" Then
            ' Pads the number the way GetDamageMedDM_No makes them, so typing 42 finds 000042; the
            ' padded value stays in the box.
            txtDocId.Value = txtDocId.Value.PadLeft(6, "0")
        End If

        _dt = New IndentBLL().GetDamageMedicneHistory(Fdate, Tdate, txtDocId.Value) 'Getting damage items based on date

        ' Both branches bind, so an empty result clears the history list.
        If _dt.Rows.Count > 0 Then


            RptrStoreReqHistory.DataSource = _dt
            RptrStoreReqHistory.DataBind()
        Else

            RptrStoreReqHistory.DataSource = _dt
            RptrStoreReqHistory.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' Builds one DamageMedicineItemList per rendered row from its hidden inputs. Blank numeric
    ''' fields stay 0, except strip and pack, which become 1. Text that does not convert throws, and
    ''' the error is logged and reported as False. The total is the sum of the line amounts: 15.00
    ''' and 48.00 give 63.
    ''' </summary>
    Function SaveData() As Boolean
        Try


            Dim damageMedicineDto As New DamageMedicineDto 'Object of Dto Model

            Dim damageMedicineItemList As DamageMedicineItemList

            Dim totalAmount As Double = 0
            For row_no As Integer = 0 To RptrDeptIssueTable.Items.Count - 1

                damageMedicineItemList = New DamageMedicineItemList
                damageMedicineItemList.Itcode = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnMedCode"), HtmlInputHidden).Value 'Item code
                damageMedicineItemList.Doctype = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcDoctype"), HtmlInputHidden).Value
                damageMedicineItemList.Docno = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcDocno"), HtmlInputHidden).Value
                damageMedicineItemList.ItcSlno = CType(RptrDeptIssueTable.Items(row_no).FindControl("hiditcItcSlno"), HtmlInputHidden).Value
                damageMedicineItemList.Breakable = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidbreakable"), HtmlInputHidden).Value
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hidbreakqty"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.BreakQty = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidbreakqty"), HtmlInputHidden).Value
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcMrptype"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.MrpType = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItcMrptype"), HtmlInputHidden).Value

                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnissueqty"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.PhyQty = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnissueqty"), HtmlInputHidden).Value
                ' A blank strip or pack becomes 1, the same default AddRow uses when pricing.
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hidstrip"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.ItnStrip = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidstrip"), HtmlInputHidden).Value Else damageMedicineItemList.ItnStrip = 1
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hidpack"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.ItnPack = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidpack"), HtmlInputHidden).Value Else damageMedicineItemList.ItnPack = 1
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqoh"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.QOH = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqoh"), HtmlInputHidden).Value
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqohLoose"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.QOHLoose = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnqohLoose"), HtmlInputHidden).Value

                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItnMrp"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.ItnMrp = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidItnMrp"), HtmlInputHidden).Value

                damageMedicineItemList.McCode = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidMcCode"), HtmlInputHidden).Value
                damageMedicineItemList.TxCode = CType(RptrDeptIssueTable.Items(row_no).FindControl("hidTxCode"), HtmlInputHidden).Value
                damageMedicineItemList.ItcBatchNo = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnbatch"), HtmlInputHidden).Value
                If CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value <> "" Then damageMedicineItemList.ItAmount = CType(RptrDeptIssueTable.Items(row_no).FindControl("hdnamount"), HtmlInputHidden).Value


                totalAmount += damageMedicineItemList.ItAmount

                damageMedicineDto.DamageMedicne.Add(damageMedicineItemList)

            Next


            ' The number is hdn_dmno from the page's first load or last reset. Quotes are stripped
            ' from the description, as in the check before saving.
            Return New IndentBLL().SaveDamageMedicine(damageMedicineDto, hdn_dmno.Value, txt_desc.Value.Replace("'", "").Trim, totalAmount)
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Opens a history entry: its lines fill the repeater through the same hidden inputs, and its
    ''' header fills the description, total, date and number. The key goes to hdn_dmcSlno for cancel
    ''' and to hdnSerial for print, and Save gives way to Cancel and Print.
    ''' </summary>
    Protected Sub RptrStoreReqHistory_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptrStoreReqHistory.ItemCommand
        Select Case e.CommandName
            Case "view"
                hdn_dmcSlno.Value = e.CommandArgument
                hdnSerial.Value = e.CommandArgument
                ' The command argument is the entry's dmc_slno, converted to Integer for the
                ' query.
                _dt = New IndentBLL().GetDamageItemItemDetails(e.CommandArgument)
                If _dt.Rows.Count > 0 Then
                    RptrDeptIssueTable.DataSource = _dt
                    RptrDeptIssueTable.DataBind()
                    ' Client script blocks are identified by type and key, so the later
                    ' registration under setalert with the same type is ignored.
                    ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "setalert", "<script language='javascript'>$('#BackButton').show();</script>", False)
                    txt_desc.Value = IIf(IsDBNull(_dt.Rows(0).Item("dmc_description")), "", _dt.Rows(0).Item("dmc_description"))

                    ' A missing total shows as 0, formatted to the hospital places.
                    div_amount.InnerText = IIf(IsDBNull(_dt.Rows(0).Item("totalamount")), 0, _dt.Rows(0).Item("totalamount"))
                    div_amount.InnerText = FormatNumber(Val(div_amount.InnerText), hidDecimal.Value)
                    div_date.InnerText = IIf(IsDBNull(_dt.Rows(0).Item("dmd_date")), "", _dt.Rows(0).Item("dmd_date"))
                    txt_sl.Value = IIf(IsDBNull(_dt.Rows(0).Item("dm_no")), "", _dt.Rows(0).Item("dm_no"))
                    ' A viewed entry is not saved again; only cancel and print are offered.
                    SaveButton.Visible = False
                    BtnCancel.Visible = True
                    btnPrint.Visible = True

                    ' Deferred, so the hide runs after the other startup scripts.
                    _genfun.RunScript(Page, "$('.hide').hide();", True)
                    ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "setalert", "<script language='javascript'>$('#BackButton').show();</script>", False)
                    ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "setprint", "<script language='javascript'>$('#btnPrint').show();</script>", False)

                End If

        End Select

    End Sub

    Private Sub ShowPopUp(ByVal nSerialNo As String)
        Dim _Script As String = ""
        If nSerialNo.Length > 0 Then

            hdnSerial.Value = nSerialNo
            btnPrint.Visible = True
            btnPrint.Style.Add("display", "none")

            ScriptManager.RegisterClientScriptBlock(Page, Me.GetType(), "setalert", "<script language='javascript'> var cnfm=confirm('Do you want to print ?');  if (cnfm) { $('#btnPrint').trigger('click');} </script>", False)


        End If
    End Sub

    ''' <summary>
    ''' Returns False when the entry is already cancelled or unknown; hdn_dmcSlno is converted to
    ''' Integer.
    ''' </summary>
    Function Delete() As Boolean
        Return New IndentBLL().CancelDamageEntry(hdn_dmcSlno.Value) 'Changing the cancel status to 1

    End Function
    ''' <summary>
    ''' Returns from a viewed entry to a new one: a fresh number, empty lines and the default date
    ''' range, without reloading the history.
    ''' </summary>
    Protected Sub BackButton_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.ServerClick
        Dim objGenFunc As GenFunction = New GenFunction


        objGenFunc.RunScript(Me, "changeToPageLoadView();", True)

        txtDocId.Value = ""
        txtFDate.Value = objGenFunc.GetDateString(DateTime.Today.Date.AddDays(-4), "dd/MM/yyyy")
        txtTDate.Value = objGenFunc.GetDateString(DateTime.Today.Date, "dd/MM/yyyy")

        LoadPageInitData()
        LoadRepeater()
        txt_desc.Focus()
    End Sub

    ''' <summary>
    ''' Needs both dates; text that does not parse as dd/MM/yyyy becomes Date.MinValue. A from-date
    ''' later than the to-date is refused, while equal dates list one day.
    ''' </summary>
    Protected Sub btnSearch_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.ServerClick

        Dim objGenFunc As GenFunction = New GenFunction
        Try
            Dim dtFdt As Date
            Dim dtTdt As Date
            If txtFDate.Value = "" Then
                objGenFunc.RunScript(Me, "ShowError('Warning','Enter From Date ');", False)
                txtFDate.Focus()
                Exit Sub
            End If
            If txtTDate.Value = "" Then
                objGenFunc.RunScript(Me, "ShowError('Warning','Enter To Date ');", False)
                txtTDate.Focus()
                Exit Sub

            End If
            objGenFunc.ConvertToDate(txtFDate.Value, dtFdt, "dd/MM/yyyy")
            objGenFunc.ConvertToDate(txtTDate.Value, dtTdt, "dd/MM/yyyy")
            If dtFdt > dtTdt Then
                objGenFunc.RunScript(Me, "ShowError('Warning','To date must be greater than From date ');", False)
                Exit Sub
            End If

            objGenFunc.RunScript(Me, "ChagePageView();", False)
            FillDamageEntryHistory()

        Catch ex As Exception
            objGenFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only asks; the cancel itself runs in MsgButton_Click once hdnActionState is Cancel.
    ''' </summary>
    Protected Sub btndelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btndelete.Click

        hdnActionState.Value = "Cancel"
        BackButton.Visible = True
        _genfun.RunScript(Me, "UserMsgBox('Do you want to delete ?',' Confirmation')", False)

    End Sub
    ''' <summary>
    ''' Restores the default range and clears the number filter before listing again. Formatting Now
    ''' as dd/MM/yyyy keeps only its date, the same as Today.
    ''' </summary>
    Protected Sub btnClear_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.ServerClick
        'Clear the Controls on the page
        Try
            txtFDate.Value = _genfun.GetDateString(DateTime.Today.Date.AddDays(-4), "dd/MM/yyyy")
            txtTDate.Value = _genfun.GetDateString(DateTime.Now, "dd/MM/yyyy")
            txtDocId.Value = ""
            FillDamageEntryHistory()
            _genfun.RunScript(Me, "ChagePageView();", True)


        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns 1 when the outlet already has a monthly process of type O for the month of the given
    ''' date and 0 when not. It returns 2 when the text is not a dd/MM/yyyy date and 3 for any other
    ''' error.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function CheckMonthlyProcessexists(ByVal paramData As String) As Integer

        Dim objFunc As New GenFunction
        Dim obj As New Indent_DamageMedicine, checkDate As New Date
        Try
            ' The date must parse before the query runs; a failure is thrown so that it reaches
            ' the 2 result below.
            If Not objFunc.ConvertToDate(paramData, checkDate, "dd/MM/yyyy") Then
                Throw New Exception("Invalid date")
            End If
            ' The outlet comes from the session, and type O is fixed for this page.
            Return New PharmacyStoreBLL().CheckMonthlyProcessExists(obj.Session("IndentOutletCode"), checkDate, "O")
        Catch ex As Exception
            objFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            ' The invalid-date case is told apart by its message text, so the text thrown above
            ' and this test must agree.
            If ex.Message.Contains("Invalid date") Then
                Return 2
            End If
            Return 3    'Error in checking
        End Try
    End Function


End Class
