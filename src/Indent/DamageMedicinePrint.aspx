<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DamageMedicinePrint.aspx.vb"
    Inherits="Indent_DamageMedicinePrint" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server" id="Head1">
    <title>Damage Entry</title>
</head>
<body>
    <div id="divNotFound" runat="server" visible="false">
        Damage entry not found.
    </div>
    <div id="divEntry" runat="server">
        <b>Damage Entry</b>
        <table width="100%">
            <tr>
                <td>ID</td>
                <td id="tdNo" runat="server"></td>
                <td>Date</td>
                <td id="tdDate" runat="server"></td>
                <td>Outlet</td>
                <td id="tdOutlet" runat="server"></td>
            </tr>
            <tr>
                <td>Description</td>
                <td colspan="5" id="tdDescription" runat="server"></td>
            </tr>
        </table>
        <asp:Repeater runat="server" ID="RptrItems">
            <HeaderTemplate>
                <table width="100%" border="1" cellspacing="0" cellpadding="2">
                    <tr>
                        <th>Sl</th>
                        <th>ALIAS</th>
                        <th>Item Name</th>
                        <th>Batch</th>
                        <th>Type</th>
                        <th style="text-align: right">Qty</th>
                        <th style="text-align: right">Rate</th>
                        <th style="text-align: right">Amount</th>
                    </tr>
            </HeaderTemplate>
            <ItemTemplate>
                <tr>
                    <td><%#Container.DataItem("slno")%></td>
                    <td><%#Container.DataItem("itemalias")%></td>
                    <td><%#HttpUtility.HtmlEncode(Container.DataItem("item"))%></td>
                    <td><%#Container.DataItem("batch")%></td>
                    <td><%#Container.DataItem("type")%></td>
                    <td style="text-align: right"><%#Container.DataItem("issueqty")%></td>
                    <td style="text-align: right"><%#FormatNumber(Container.DataItem("rate"), RateDecimal)%></td>
                    <td style="text-align: right"><%#FormatNumber(Container.DataItem("amount"), AmountDecimal)%></td>
                </tr>
            </ItemTemplate>
            <FooterTemplate>
                </table>
            </FooterTemplate>
        </asp:Repeater>
        <div style="text-align: right">
            <b>Total <span id="spnTotal" runat="server"></span></b>
        </div>
        <script type="text/javascript">
            window.print();
        </script>
    </div>
</body>
</html>
