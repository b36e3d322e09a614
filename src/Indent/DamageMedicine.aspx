<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DamageMedicine.aspx.vb"
    Inherits="Indent_DamageMedicine" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server" id="Head1">
    <title>Damage Medicine</title>
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet"
        type="text/css" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <link href="../node_modules/jquery-ui/dist/themes/base/jquery-ui.min.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="DamageMedicine.js" type="text/javascript"></script>
    <script language="javascript" type="text/javascript">
        function ShowMessage(MessageArgs, MessageType) {
            $("#" + "<%=MsgButton.ClientId %>").click();
        }
    </script>
</head>
<body>
    <form id="StoreRequisition" runat="server">
    <div id="divMsg">
    </div>
    <div id="divMsgParal" class="Paralel">
    </div>
    <asp:ScriptManager runat="server" ID="ScriptManager1">
    </asp:ScriptManager>
    <asp:UpdatePanel runat="server" ID="UpdatePanel1">
        <ContentTemplate>
            <div id="titledisplay" runat="server" class="TitleDisplay">
                <b>Damage Entry</b>
                
            </div>
            <div id="Div1" style="width: 100%;">
                <div id="divsearch">
                    <input type="hidden" id="hdnPageState" runat="server" value="I" />
                    <input type="hidden" id="hdnEdtDbSerialNo" runat="server" value="" />
                    <input type="hidden" id="hdnRequsetFrom" runat="server" value="" />
                    <input type="hidden" id="hdnOutletCode" runat="server" value="" />
                    <input type="hidden" id="hdnReqDocId" runat="server" value="" />
                    <input type="hidden" id="hdnReqType" runat="server" value="P" />
                    <input type="hidden" id="hdnReqtBy" runat="server" value="" />
                    <input type="hidden" id="hdnPriority" runat="server" value="H" />
                    <input type="hidden" id="hdnReqTo" runat="server" value="S" />
                    <input type="hidden" id="hdnReqFrom" runat="server" value="" />
                    <input type="hidden" id="hdnPharCode" runat="server" value="" />
                    <input type="hidden" id="hdnStoreCode" runat="server" value="" />
                    <input type="hidden" id="hdnActionState" runat="server" />
                    <input type="hidden" id="hidDecimal" runat="server" />
                    <input type="hidden" id="hidInvDecimal" runat="server" />
                </div>
                <table width="100%">
                    <tr style="height: 30px;">
                        <td>
                            ID
                        </td>
                        <td>
                            <input type="text" id="txt_sl" style="width: 90%;" runat="server" onkeypress="return NumbersOnly(event);"
                                onclick="return txt_sl_onclick()" />
                        </td>
                        <td>
                            Date
                        </td>
                        <td>
                            <div id="div_date" runat="server" class="bedshift_popup_txt2" style="width: 90%;
                                color: black; background-color: white;">
                            </div>
                        </td>
                        <td>
                            Outlet
                        </td>
                        <td>
                            <input type="text" id="txtoutlet" runat="server" style="width: 90%;" />
                        </td>
                        <td>
                            <div id="div_amount" runat="server" class="bedshift_popup_txt2" style="width: 90%;
                                color: black; background-color: white;">
                            </div>
                        </td>
                        <td>
                            Description
                        </td>
                        <td colspan="3">
                            <textarea id="txt_desc" runat="server" class="Mandatory jumpFocusToNext" style="width: 95%;
                                padding: 0px;" maxlength="40"></textarea>
                        </td>
                    </tr>
                </table>
                <table>
                    <tr>
                        <td>
                            <input type="text" id="txtFDate" runat="server" readonly="readonly" class="serchdateclass"
                                style="width: 150PX; position: relative;" placeholder="From Date" title="From Date" />
                        </td>
                        <td>
                            
                            To
                        </td>
                        <td>
                            <input type="text" id="txtTDate" runat="server" readonly="readonly" class="serchdateclass"
                                style="width: 150PX; position: relative;" placeholder="To Date" title="To Date" />
                        </td>
                        <td>
                            
                            Doc #
                        </td>
                        <td>
                            <input type="text" id="txtDocId" runat="server" class="serchdateclass" style="width: 150PX;
                                position: relative;" placeholder="DocId" title="DocId" onkeypress="return numOnly(event)"
                                maxlength="6" />
                        </td>
                        <td>
                            
                            <input type="button" id="btnSearch" runat="server" class="NewButton" value='Search [Alt+R]'
                                title="Click to clear" accesskey="R" style="width: 100px; height: 30px;" />
                        </td>
                        <td>
                            <input type="button" id="btnClear" runat="server" class="NewButton" value='Clear [Alt+C]'
                                title="Click to clear" accesskey="C" style="width: 100px; height: 30px;" />
                        </td>
                    </tr>
                </table>
                <div style="padding-top: 10px;">
                    <div class="ItemDetails" style="margin-top: 1px;">
                        <div id="div_itemIssueTableheading">
                            <table style="vertical-align: middle; text-align: center;" class="TblItmDtls">
                                <thead>
                                    <tr>
                                        <th style="width: 5%;">
                                            Sl
                                        </th>
                                        <th style="width: 10%">
                                            ALIAS
                                        </th>
                                        <th style="width: 25%">
                                            Item Name
                                        </th>
                                        <th style="width: 10%">
                                            Batch
                                        </th>
                                        <th style="width: 10%; text-align: right;">
                                            QOH
                                        </th>
                                        <th style="text-align: right; width: 10%" >
                                            Rate
                                        </th>
                                        <th style="width: 10%">
                                            Type
                                        </th>
                                        <th style="width: 10%; text-align: right">
                                            Qty
                                        </th>
                                        <th style="text-align: right; display: none; width: 10%;">
                                            Amount
                                        </th>
                                        <th style="text-align: left;">
                                            Chk
                                        </th>
                                    </tr>
                                </thead>
                            </table>
                        </div>
                        <div style="" id="div_ItemIssueTable">
                            <asp:Repeater runat="server" ID="RptrDeptIssueTable">
                                <HeaderTemplate>
                                    <table id="tblDeptIssue" class="TblItmDtls" style="height: auto;">
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr>
                                        <td style="width: 5%" class=''>
                                            <input type="hidden" id="hdnItemId" value='<%# Container.DataItem("ItemSlno")%>'
                                                runat="server" />
                                            <input type="hidden" id="hdnDBSerialNo" value='<%# Container.DataItem("DbSerialNo")%>'
                                                runat="server" />
                                            <input type="hidden" id="hdnMedCode" value='<%# Container.DataItem("MedCode")%>'
                                                runat="server" />
                                            <input type="hidden" id="hdnItem" value='<%# Container.DataItem("item")%>' runat="server" />
                                            <input type="hidden" id="hdnbatch" value='<%# Container.DataItem("batch")%>' runat="server" />
                                            <input type="hidden" id="hdnqoh" value='<%# Container.DataItem("qoh")%>' runat="server" />
                                            <input type="hidden" id="hdnqohLoose" value='<%# Container.DataItem("qohloose")%>'
                                                runat="server" />
                                            <input type="hidden" id="hdnrate" value='<%# Container.DataItem("rate")%>' runat="server" />
                                            <input type="hidden" id="hdnissueqty" value='<%# Container.DataItem("issueqty")%>'
                                                runat="server" />
                                            <input type="hidden" id="hidbreakable" value='<%# Container.DataItem("breakable")%>'
                                                runat="server" />
                                            <input type="hidden" id="hidbreakqty" value='<%# Container.DataItem("breakqty")%>'
                                                runat="server" />
                                            <input type="hidden" id="hidstrip" value='<%# Container.DataItem("itnstrip")%>' runat="server" />
                                            <input type="hidden" id="hidpack" value='<%# Container.DataItem("itnpack")%>' runat="server" />
                                            <input type="hidden" id="hidItcDoctype" value='<%# Container.DataItem("doctype")%>'
                                                runat="server" />
                                            <input type="hidden" id="hiditcDocno" value='<%# Container.DataItem("docno")%>' runat="server" />
                                            <input type="hidden" id="hiditcItcSlno" value='<%# Container.DataItem("itcslno")%>'
                                                runat="server" />
                                            <input type="hidden" id="hidItcMrptype" value='<%# Container.DataItem("mrptype")%>'
                                                runat="server" />
                                            <input type="hidden" id="hidItnMrp" value='<%# Container.DataItem("itnmrp")%>' runat="server" />
                                            <input type="hidden" id="hidMcCode" value='<%# Container.DataItem("mccode")%>' runat="server" />
                                            <input type="hidden" id="hidTxCode" value='<%# Container.DataItem("txcode")%>' runat="server" />
                                            <input type="hidden" id="hdntype" value='<%# Container.DataItem("type")%>' runat="server" />
                                            <input type="hidden" id="hdnamount" value='<%# Container.DataItem("amount")%>' runat="server" />
                                            <input type="hidden" id="hiditemalias" value='<%#Container.DataItem("itemalias")%>'
                                                runat="server" />
                                            <input type="hidden" id="hdn_CSSD" value='<%#Container.DataItem("CSSD")%>' runat="server" />
                                            <%# Container.DataItem("slno")%>
                                        </td>
                                        <td style="width: 10%" class=''>
                                            <%#Container.DataItem("itemalias")%>
                                        </td>
                                        <td style="width: 25%" class=''>
                                            <%#HttpUtility.HtmlEncode(Container.DataItem("item"))%>
                                        </td>
                                        <td style="width: 10%" class=''>
                                            <%#Container.DataItem("batch")%>
                                        </td>
                                        <td style="width: 10%; text-align: right;" class='hideq'>
                                            <%#Container.DataItem("qoh")%>
                                        </td>
                                        <td class='hideq' style="text-align: right; width: 10%">
                                            <%#IIf(hidInvDecimal.Value = 4, String.Format("{0:f4}", Container.DataItem("rate")), String.Format("{0:f3}", Container.DataItem("rate")))%>
                                        </td>
                                        <td class='' style="width: 10%;">
                                            <%#Container.DataItem("type")%>
                                        </td>
                                        <td class='' style="width: 10%; text-align: right">
                                            <%#Container.DataItem("issueqty")%>
                                        </td>
                                        <td class='' style="text-align: right; display: none; width: 10%;">
                                            <%#Container.DataItem("amount")%>
                                        </td>
                                        <td style="text-align: right" class=''>
                                            <asp:ImageButton runat="server" ImageUrl="../Img/Edit.png" Style="padding: 2px" CommandName="EditRow"
                                                CssClass="NewButton hide" ID="DietListingimgEdit" CommandArgument='<%# Container.DataItem("ItemSlno")%>'
                                                ToolTip="Edit Item" />
                                        </td>
                                        <td style="text-align: left;" class=''>
                                            <asp:ImageButton runat="server" ID="DietListingimgDelete" title="Clear" Style="padding: 0px;
                                                cursor: pointer;" CssClass="NewButton hide" CommandArgument='<%# Container.DataItem("ItemSlno")%>'
                                                ImageUrl="../Img/Clear.png" ToolTip="Delete Row" CommandName="DeleteRow" />
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    <tr class='hide'>
                                        <td style="width: 5%">
                                            <input type="hidden" id="hidFootItemSlno" runat="server" value="" />
                                            <input type="hidden" id="hidFooterDbSerialNo" runat="server" value="NIL" />
                                            <input type="hidden" id="hdn_ItnLoose" runat="server" />
                                            <input type="hidden" id="hdn_ItnPack" runat="server" />
                                            <input type="hidden" id="hdn_ItnStrip" runat="server" />
                                            <input type="hidden" id="hdn_Breakable" runat="server" />
                                            <input type="hidden" id="hdn_BreakQty" runat="server" />
                                            <input type="hidden" id="hid_Doctype" runat="server" />
                                            <input type="hidden" id="hid_docno" runat="server" />
                                            <input type="hidden" id="hid_itcSlno" runat="server" />
                                            <input type="hidden" id="hid_MrpType" runat="server" />
                                            <input type="hidden" id="hidMrp" runat="server" />
                                            <input type="hidden" id="hid_mccode" runat="server" />
                                            <input type="hidden" id="hid_txcode" runat="server" />
                                            <input type="hidden" id="hid_purrate" runat="server" />
                                            <input type="hidden" id="hid_batch" runat="server" />
                                            <input type="hidden" id="hid_purtype" runat="server" />
                                            <input type="hidden" id="hdnCSSD" runat="server" />
                                        </td>
                                        <td style="width: 10%">
                                            <input type="text" id="txt_ItemAlias" runat="server" class="Mandatory clsDictList jumpFocusToNext"
                                                style="width: 90%" tabindex="7" />
                                        </td>
                                        <td style="width: 25%">
                                            <input type="text" id="txt_MedList" runat="server" class="Mandatory clsDictList jumpFocusToNext"
                                                style="width: 90%;" tabindex="7" />
                                            <input type="hidden" id="hdnFooterMedCode" runat="server" value="" />
                                        </td>
                                        <td style="width: 10%">
                                            <input type="text" id="txt_batch" runat="server" class="jumpFocusToNext Mandatory"
                                                style="width: 90%; text-align: left; background-color: white;" tabindex="0" />
                                        </td>
                                        <td style="width: 10%">
                                            <input type="text" id="txt_QOH" runat="server" style="width: 90%; text-align: right;
                                                background-color: white;" onkeypress="return numDotOnly(event)" disabled="disabled" />
                                        </td>
                                        <td style="text-align: right; width: 10%">
                                            <input type="text" id="txt_Rate" runat="server" style="width: 90%; text-align: right;
                                                background-color: white;" tabindex="8" onkeypress="return numDotOnly(event);"
                                                disabled="disabled" />
                                        </td>
                                        <td style="width: 10%">
                                            <input type="text" id="txt_type" runat="server" class=" jumpFocusToNext" style="width: 90%;
                                                text-align: left; margin-left: 2%;" tabindex="8" onkeypress="return numDotOnly(event)"
                                                disabled="disabled" />
                                        </td>
                                        <td style="width: 10%">
                                            <input type="text" id="txt_IssueQty" runat="server" class=" jumpFocusToNext Mandatory"
                                                style="width: 90%; text-align: right;" tabindex="8" onkeypress="return numDotOnly(event)" />
                                        </td>
                                        <td style="text-align: right; display: none; width: 10%;">
                                            <input type="text" id="txt_amount" runat="server" class=" jumpFocusToNext" style="width: 95%;
                                                text-align: left;" tabindex="8" disabled="disabled" />
                                        </td>
                                        <td style="text-align: right;" class=''>
                                            <asp:ImageButton runat="server" ImageUrl="../Img/OK.png" Style="padding: 2px" CommandName="AddRow"
                                                CssClass="NewButton" ID="StoreReqImagebtnAdd" ToolTip="Add Item" TabIndex="9" />
                                        </td>
                                        <td style="text-align: left;" class=''>
                                            <asp:ImageButton runat="server" ImageUrl="../Img/Clear.png" Style="padding: 2px" CommandName="ClearTxt"
                                                CssClass="NewButton" ID="StoreReqImagebtnClear" ToolTip="Clear" TabIndex="10" />
                                        </td>
                                    </tr>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                        </div>
                        <div id="div_PreviousReqListing" style="display: none">
                            <asp:Repeater ID="RptrStoreReqHistory" runat="server">
                                <HeaderTemplate>
                                    <table id="idRptrStoreReqHistory" class="tbl">
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr>
                                        <td class=''>
                                            <%#Container.DataItem("slno")%>
                                        </td>
                                        <td class=''>
                                            <%#Container.DataItem("dm_no")%>
                                        </td>
                                        <td class=''>
                                            <%#Container.DataItem("dmd_date")%>
                                        </td>
                                        <td class=''>
                                            <%#Container.DataItem("usc_name")%>
                                        </td>
                                        <td class=''>
                                            <asp:ImageButton runat="server" ImageUrl="../Img/ViewRecord.png" Style="padding: 2px"
                                                CommandName="view" CssClass="NewButton" ID="ListingimgEdit" CommandArgument='<%# Container.DataItem("dmc_slno")%>'
                                                ToolTip="View" />
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                        </div>
                    </div>
                    <div class="Clear">
                    </div>
                </div>
                <div id="divDisplayHead" style="display: none;">
                    <div id="divDisplay" runat="server" style="display: none;">
                    </div>
                    <div class="Clear" style="height: 30px;">
                    </div>
                </div>
                <table style="width: 25%; border: 1px solid #0f83bc; margin-left: auto; margin-right: auto;
                    margin-top: 5px;" cellpadding="2" cellspacing="3">
                    <tr>
                        <td>
                            <input type="button" id="btnPrint" runat="server" accesskey="P" value="Print [Alt+P]"
                                class="NewButton" style="height: 30px; width: 100px;" />
                        </td>
                        <td>
                            <input type="button" id="viewList" runat="server" class="NewButton" value="View Previous"
                                style="height: 30px; width: 100px;" onclick="ChagePageView()" />
                        </td>
                        <td>
                            <input type="button" id="SaveButton" runat="server" class="NewButton" value="Save [Alt+S]"
                                style="height: 30px; width: 100px;" />
                        </td>
                        <td>
                            <input type="button" id="BackButton" runat="server" name="BackButton" class="NewButton"
                                accesskey="N" value="New [Alt+N]" style="height: 30px; width: 100px; display: none" />
                        </td>
                        <td>
                            <input type="button" id="BtnCancel" runat="server" name="cancel" class="NewButton"
                                accesskey="L" value="Delete [Alt+L]" style="height: 30px; width: 100px;" onclick="AlertConfirm();" />
                        </td>
                        <td>
                            <asp:Button runat="server" ID="MsgButton" Text="" class="NewButton" Style="padding: 5px;
                                height: 30px; width: 100px; display: none" />
                        </td>
                        <td>
                            <asp:Button runat="server" ID="btndelete" Text="" class="NewButton" Style="padding: 5px;
                                height: 30px; width: 100px; display: none" />
                        </td>
                    </tr>
                </table>
                <input type="hidden" id="hdnSerial" value="" runat="server" />
                <input type="hidden" id="hdntype" value="" runat="server" />
                <input type="hidden" runat="server" id="hdn_dmcSlno" />
                <input type="button" id="hdn_delete" runat="server" style="display: none" />
                <input type="hidden" id="hdn_dmno" runat="server" />
                <input type="hidden" runat="server" id="hdn_ItnStrip1" />
                <input type="hidden" id="hdn_Itnpack1" runat="server" />
            </div>
        </ContentTemplate>
    </asp:UpdatePanel>
    </form>
</body>
</html>
