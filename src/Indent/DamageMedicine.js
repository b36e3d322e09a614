// Client script of the Damage Entry page (DamageMedicine.aspx): the functions that its markup and code-behind call.
// Fields of the item grid carry the repeater's prefix in their ids, so they are found by the end of their id.
var monthClosed = false;
var batchFields = {
    txt_MedList: "hdn_itc_Desc", hdnFooterMedCode: "hdn_it_code", txt_batch: "hdn_batch", hid_batch: "hdn_batch", txt_QOH: "hdn_qoh",
    txt_Rate: "hdn_prate", hid_purrate: "hdn_prate", txt_type: "hdn_purtype", hdn_Breakable: "hdn_breakable", hdn_BreakQty: "hdn_breakqty",
    hdn_ItnStrip: "hdn_itnstrip", hdn_ItnPack: "hdn_itnpack", hdn_ItnLoose: "hdn_itnloose", hid_Doctype: "hdn_itcDoctypeval",
    hid_docno: "hdn_itcdocnoval", hid_itcSlno: "hdn_itcSlno", hid_MrpType: "hdn_mrptype", hidMrp: "hdn_itnMrp", hid_mccode: "hdn_mcCode",
    hid_txcode: "hdn_txCode"
};

// Save does not post while the entry's month is closed: caught before the button's own postback.
document.addEventListener("click", function (e) {
    if (monthClosed && e.target.id == "SaveButton") {
        e.stopPropagation();
        e.preventDefault();
        ShowError("Warning", "The month is closed: the entry cannot be saved");
    }
}, true);

function entry(name) {
    return $("[id$='_" + name + "']");
}

function pageMethod(name, data, success) {
    $.ajax({ type: "POST", url: "DamageMedicine.aspx/" + name, data: JSON.stringify(data), contentType: "application/json; charset=utf-8",
        dataType: "json", success: function (r) { success(r.d); } });
}

function pageLoadBaseJquery() {
    ShowDate();
    $(document).off(".damage")
        .on("click.damage", "#btnPrint", PrintData)
        .on("keydown.damage", "[id$='_txt_ItemAlias'], [id$='_txt_MedList']", function (e) {
            if (e.keyCode != 13) return;
            e.preventDefault();
            e.stopImmediatePropagation();
            pageMethod("BindBatch", { itemCode: $.trim($(this).val()) }, function (html) {
                $("#divDisplay").html(html).dialog({ title: "Select Batch", modal: true, width: 600,
                    close: function () { $(this).dialog("destroy"); } });
            });
        })
        .on("click.damage", "[id$='_StoreReqImagebtnAdd']", function () {
            entry("txt_QOH").add(entry("txt_Rate")).add(entry("txt_type")).add(entry("txt_amount")).prop("disabled", false);
        });
    pageMethod("CheckMonthlyProcessexists", { paramData: $.trim($("#div_date").text()) }, function (result) {
        monthClosed = result == 1;
        if (monthClosed) ShowError("Warning", "The month is closed: the entry cannot be saved");
    });
}

function ShowDate() {
    $("#txtFDate, #txtTDate").datepicker({ dateFormat: "dd/mm/yy" });
}

function getItemDetails(row) {
    $.each(batchFields, function (field, hidden) {
        entry(field).val($(row).find("#" + hidden).val());
    });
    $("#divDisplay").dialog("close");
    entry("txt_IssueQty").focus();
}

function ResetRepeater() {
    $(".hide").toggle($("#SaveButton").length > 0);
}

function keyCodeEnterFocusNext() {
    $(document).off("keydown.next").on("keydown.next", ".jumpFocusToNext", function (e) {
        if (e.keyCode != 13) return;
        e.preventDefault();
        var fields = $(".jumpFocusToNext:visible:enabled");
        fields.eq(fields.index(this) + 1).focus();
    });
}

function ShowError(type, message) {
    $("#divMsg").attr("class", type).text(message).show();
}

function UserMsgBox(message, title) {
    $("<div></div>").text(message).dialog({ title: title, modal: true, buttons: {
        Yes: function () { $(this).dialog("destroy").remove(); ShowMessage(); },
        No: function () { $(this).dialog("destroy").remove(); }
    } });
}

function AlertConfirm() {
    $("#btndelete").click();
}

function ChagePageView() {
    $("#div_itemIssueTableheading, #div_ItemIssueTable").hide();
    $("#div_PreviousReqListing, #BackButton").show();
}

function changeToPageLoadView() {
    $("#div_PreviousReqListing").hide();
    $("#div_itemIssueTableheading, #div_ItemIssueTable").show();
}

function setPageNation() {
    var rows = $("#idRptrStoreReqHistory tr"), size = 10;
    $("#divPager").remove();
    if (rows.length <= size) return;
    var pager = $("<div id='divPager'></div>").insertAfter("#idRptrStoreReqHistory");
    for (var page = 0; page * size < rows.length; page++) {
        $("<a href='#' style='margin: 0 4px'></a>").text(page + 1).data("page", page).appendTo(pager);
    }
    pager.on("click", "a", function (e) {
        e.preventDefault();
        var page = $(this).data("page");
        rows.hide().slice(page * size, (page + 1) * size).show();
    });
    pager.find("a").first().click();
}

// Lines are in the grid: the outlet they come from is fixed.
function disableReqFromList() {
    $("#txtoutlet").prop("readonly", true);
}

// A line's type comes from its batch, never from typing.
function ReqTypeCheck() {
    entry("txt_type").prop("readonly", true);
}

// The ID is the entry's own number: a click selects it.
function txt_sl_onclick() {
    $("#txt_sl").select();
    return true;
}

function NumbersOnly(e) {
    var key = e.which || e.keyCode;
    return key < 32 || (key >= 48 && key <= 57);
}

function numOnly(e) {
    return NumbersOnly(e);
}

function numDotOnly(e) {
    var key = e.which || e.keyCode;
    return NumbersOnly(e) || (key == 46 && (e.target || e.srcElement).value.indexOf(".") < 0);
}

function PrintData() {
    $("<div><iframe style='width: 100%; height: 100%; border: 0'></iframe></div>").find("iframe")
        .attr("src", "DamageMedicinePrint.aspx?Serial=" + $("#hdnSerial").val()).end()
        .dialog({ title: "Print", modal: true, width: 800, height: 600, close: function () { $(this).dialog("destroy").remove(); } });
}
