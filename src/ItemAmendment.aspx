<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ItemAmendment.aspx.vb" Inherits="Laundry_ItemAmendment" %>

<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Item Amendment</title>
    <link rel="stylesheet" href="/javascript/jquery-ui/css/smoothness/jquery-ui.min.css" />
    <link rel="stylesheet" href="/javascript/jquery-datatables/css/jquery.dataTables.min.css" />
    <script src="/javascript/jquery/jquery.min.js"></script>
    <script src="/javascript/jquery-ui/jquery-ui.min.js"></script>
    <script src="/javascript/jquery-datatables/jquery.dataTables.min.js"></script>
    <style>
        body { font-family: sans-serif; margin: 1em 2em; }
        table.grid { border-collapse: collapse; margin-bottom: 1em; }
        table.grid th, table.grid td { border: 1px solid #ccc; padding: 3px 8px; }
        #divMessage { padding: 6px; margin-bottom: 1em; display: none; }
        #divMessage.Warning { background: #fde2e2; }
        #divMessage.Info { background: #e2f5e2; }
        #tblList tbody tr { cursor: pointer; }
    </style>
    <script>
        function SetDataTable() {
            $(function () {
                if ($('#tblList').length && !$.fn.dataTable.isDataTable('#tblList')) $('#tblList').DataTable();
            });
        }
        function ShowError(type, message) {
            $(function () { $('#divMessage').attr('class', type).text(message).show(); });
        }
        function updateDates() {
            $('#txtFrom, #txtTo').datepicker({ dateFormat: 'dd/mm/yy' });
        }
        function disabledate() {
            $('#txtFrom, #txtTo').datepicker('destroy');
        }
        function forFocusingCursor() {
            $(function () { $('input[id$=_txtITEMS]').focus(); });
        }
        // Item lookup of the entry rows: txtITEMS and txtprodITEMS, with the hidden boxes beside them.
        $(document).on('input', 'input[id$=ITEMS]', function () {
            $('#' + this.id.replace(/ITEMS$/, 'ITEMhideList')).val('');
        });
        $(document).on('focus', 'input[id$=ITEMS]', function () {
            var box = $(this), prefix = '#' + this.id.replace(/ITEMS$/, '');
            if (box.data('ui-autocomplete')) return;
            box.autocomplete({
                source: function (request, response) {
                    PageMethods.GetItems(request.term, function (items) {
                        response($.map(items, function (item) {
                            return { label: item[1] + ' (stock ' + item[2] + ')', value: item[1], code: item[0], stock: item[2] };
                        }));
                    });
                },
                select: function (event, ui) {
                    $(prefix + 'ITEMhideList').val(ui.item.code);
                    $(prefix + 'ITEMactiveList').val(ui.item.value);
                    $(prefix + 'stock').val(ui.item.stock);
                }
            });
        });
        $(document).on('click', '#tblList tbody tr', function () {
            if ($(this).data('slno')) {
                $('#hidamdslno').val($(this).data('slno'));
                $('#hidshow').click();
            }
        });
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
        <asp:UpdateProgress ID="divLoadMessage" runat="server">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <h2>Item Amendment</h2>
                <div id="divMessage"></div>
                <div id="divVisitInfo" runat="server">
                    Date: <span id="lblVisitDate" runat="server"></span>
                    <input type="hidden" id="hidianno" runat="server" />
                </div>
                <div id="divsearch" runat="server">
                    <div id="divDate1" runat="server">
                        <span id="lbldate" runat="server">From</span>
                        <input type="text" id="txtFrom" runat="server" />
                        <span id="Label1" runat="server">To</span>
                        <input type="text" id="txtTo" runat="server" />
                        <asp:Button ID="btnSearch" runat="server" Text="Search" />
                    </div>
                </div>
                <asp:Button ID="btnclose" runat="server" Text="Close View" />
                <div id="DivDashBoardOP" runat="server">
                    <div id="divamnd" runat="server" visible="false">
                        <h3>Consumed items</h3>
                        <asp:Repeater ID="Rptamnd" runat="server">
                            <HeaderTemplate><table class="grid"><tr><th>Item code</th><th>Item</th><th>Quantity</th></tr></HeaderTemplate>
                            <ItemTemplate><tr><td><%# Eval("ITEMCODE") %></td><td><%# Eval("ITEMNAME") %></td><td><%# Eval("LDN_DQTY") %></td></tr></ItemTemplate>
                            <FooterTemplate></table></FooterTemplate>
                        </asp:Repeater>
                    </div>
                    <div id="divRepeater" runat="server">
                        <h3>Consumed items</h3>
                        <asp:UpdatePanel ID="updPanel1" runat="server" UpdateMode="Conditional">
                            <ContentTemplate>
                                <input type="hidden" id="hdnMode" runat="server" />
                                <asp:Repeater ID="rptItemSelection" runat="server">
                                    <HeaderTemplate><table class="grid"><tr><th>Sl</th><th>Item</th><th>Live stock</th><th>Quantity</th><th></th></tr></HeaderTemplate>
                                    <ItemTemplate>
                                        <tr>
                                            <td><%# Eval("SLno") %><input type="hidden" id="hidSLno" runat="server" value='<%# Eval("SLno") %>' /></td>
                                            <td><%# Eval("ITEMNAME") %><input type="hidden" id="hidItemCode" runat="server" value='<%# Eval("ITEMCODE") %>' /><input type="hidden" id="hidItemName" runat="server" value='<%# Eval("ITEMNAME") %>' /></td>
                                            <td><%# Eval("LLN_STOCK") %><input type="hidden" id="hidstock" runat="server" value='<%# Eval("LLN_STOCK") %>' /></td>
                                            <td><%# Eval("LDN_DQTY") %><input type="hidden" id="hidQty" runat="server" value='<%# Eval("LDN_DQTY") %>' />
                                                <input type="hidden" id="hidEdit" runat="server" value='<%# Eval("EditMode") %>' /><input type="hidden" id="hidRemove" runat="server" value='<%# Eval("RemoveMode") %>' />
                                                <input type="hidden" id="hidSaved" runat="server" value='<%# Eval("SaveMode") %>' /><input type="hidden" id="hdnoldslno" runat="server" value='<%# Eval("LDN_SLNO") %>' /></td>
                                            <td><asp:LinkButton ID="lnkEdit" runat="server" CommandName="EditRow" CommandArgument='<%# Eval("SLno") %>' Text="Edit" />
                                                <asp:LinkButton ID="lnkDelete" runat="server" CommandName="DeleteRow" CommandArgument='<%# Eval("SLno") %>' Text="Delete" /></td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        <tr>
                                            <td><input type="hidden" id="hidFootItemSlno" runat="server" /><input type="hidden" id="txtoldslno" runat="server" /></td>
                                            <td><asp:TextBox ID="txtITEMS" runat="server" placeholder="Item name" /><input type="hidden" id="txtITEMhideList" runat="server" /><input type="hidden" id="txtITEMactiveList" runat="server" /></td>
                                            <td><input type="hidden" id="txtstock" runat="server" /></td>
                                            <td><asp:TextBox ID="txtQTY" runat="server" placeholder="Quantity" /></td>
                                            <td><asp:ImageButton ID="imgAdd" runat="server" CommandName="AddRow" AlternateText="Add" ImageUrl="data:image/svg+xml,%3Csvg xmlns='http://www.w3.org/2000/svg' width='16' height='16'%3E%3Cpath d='M7 2h2v5h5v2H9v5H7V9H2V7h5z'/%3E%3C/svg%3E" />
                                                <asp:LinkButton ID="lnkClear" runat="server" CommandName="clearBaseRow" Text="Clear" /></td>
                                        </tr>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                            </ContentTemplate>
                        </asp:UpdatePanel>
                    </div>
                    <div id="divconverted" runat="server" visible="false">
                        <h3>Generated items</h3>
                        <asp:Repeater ID="rptconv" runat="server">
                            <HeaderTemplate><table class="grid"><tr><th>Item code</th><th>Item</th><th>Quantity</th></tr></HeaderTemplate>
                            <ItemTemplate><tr><td><%# Eval("ITEMCODE") %></td><td><%# Eval("ITEMNAME") %></td><td><%# Eval("LRI_RQTY") %></td></tr></ItemTemplate>
                            <FooterTemplate></table></FooterTemplate>
                        </asp:Repeater>
                    </div>
                    <div id="divproduct" runat="server">
                        <h3>Generated items</h3>
                        <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional">
                            <ContentTemplate>
                                <input type="hidden" id="hdnprodMode" runat="server" />
                                <asp:Repeater ID="RptProduction" runat="server">
                                    <HeaderTemplate><table class="grid"><tr><th>Sl</th><th>Item</th><th>Quantity</th><th></th></tr></HeaderTemplate>
                                    <ItemTemplate>
                                        <tr>
                                            <td><%# Eval("ProdSLno") %><input type="hidden" id="hidprodSLno" runat="server" value='<%# Eval("ProdSLno") %>' /></td>
                                            <td><%# Eval("ProdITEMNAME") %><input type="hidden" id="hidprodItemCode" runat="server" value='<%# Eval("ProdITEMCODE") %>' /><input type="hidden" id="hidprodItemName" runat="server" value='<%# Eval("ProdITEMNAME") %>' /></td>
                                            <td><%# Eval("ProdLDN_DQTY") %><input type="hidden" id="hidprodQty" runat="server" value='<%# Eval("ProdLDN_DQTY") %>' />
                                                <input type="hidden" id="hidprodEdit" runat="server" value='<%# Eval("ProdEditMode") %>' /><input type="hidden" id="hidprodRemove" runat="server" value='<%# Eval("ProdRemoveMode") %>' />
                                                <input type="hidden" id="hidprodSaved" runat="server" value='<%# Eval("ProdSaveMode") %>' /><input type="hidden" id="hdnprodoldslno" runat="server" value='<%# Eval("ProdLDN_SLNO") %>' /></td>
                                            <td><asp:LinkButton ID="lnkEdit" runat="server" CommandName="EditRow" CommandArgument='<%# Eval("ProdSLno") %>' Text="Edit" />
                                                <asp:LinkButton ID="lnkDelete" runat="server" CommandName="DeleteRow" CommandArgument='<%# Eval("ProdSLno") %>' Text="Delete" /></td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        <tr>
                                            <td><input type="hidden" id="hidprodFootItemSlno" runat="server" /><input type="hidden" id="txtprodoldslno" runat="server" /></td>
                                            <td><asp:TextBox ID="txtprodITEMS" runat="server" placeholder="Item name" /><input type="hidden" id="txtprodITEMhideList" runat="server" /><input type="hidden" id="txtprodITEMactiveList" runat="server" /></td>
                                            <td><asp:TextBox ID="txtprodQTY" runat="server" placeholder="Quantity" /></td>
                                            <td><asp:ImageButton ID="imgprodAdd" runat="server" CommandName="AddRow" AlternateText="Add" ImageUrl="data:image/svg+xml,%3Csvg xmlns='http://www.w3.org/2000/svg' width='16' height='16'%3E%3Cpath d='M7 2h2v5h5v2H9v5H7V9H2V7h5z'/%3E%3C/svg%3E" />
                                                <asp:LinkButton ID="lnkClear" runat="server" CommandName="clearBaseRow" Text="Clear" /></td>
                                        </tr>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                            </ContentTemplate>
                        </asp:UpdatePanel>
                    </div>
                </div>
                <div id="divview" runat="server">
                    <asp:Repeater ID="rptList" runat="server">
                        <HeaderTemplate><table id="tblList" class="grid"><thead><tr><th>Amendment no</th><th>Date</th><th>HO</th><th>User</th></tr></thead><tbody></HeaderTemplate>
                        <ItemTemplate><tr data-slno='<%# Eval("IAN_SLNO") %>'><td><%# Eval("IAN_SLNO") %></td><td><%# Eval("IAN_DATE") %></td><td><%# Eval("MH_CODE") %></td><td><%# Eval("US_CODE") %></td></tr></ItemTemplate>
                        <FooterTemplate></tbody></table></FooterTemplate>
                    </asp:Repeater>
                </div>
                <div id="DivBottomSave" runat="server">
                    <asp:Button ID="cmdView" runat="server" Text="View" />
                    <asp:Button ID="cmdSave" runat="server" Text="Save" />
                    <asp:Button ID="cmdCancel" runat="server" Text="Cancel Amendment" />
                    <asp:Button ID="cmdClose" runat="server" Text="Close" OnClientClick="location.href = 'Login.aspx'; return false;" />
                    <input type="hidden" id="hidslnocancel" runat="server" />
                    <asp:Button ID="hidshow" runat="server" Text="Show" style="display: none" />
                    <input type="hidden" id="hidamdslno" runat="server" />
                    <input type="hidden" id="hdnclose" runat="server" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
