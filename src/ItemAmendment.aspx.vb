Imports System.Web
Imports System.Web.HttpContext
Imports System.Reflection.MethodBase
Imports System.Data
Imports System.Web.UI
Imports System.IO
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Web.Services

Partial Class Laundry_ItemAmendment
    Inherits System.Web.UI.Page

#Region "PageLoadEvent"
    'PAGE LOAD==========================================================================
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Page_Load runs on every request, postbacks included. On each request it registers
        ' SetDataTable and a script that disables the save button. Handlers that run later in the
        ' same request register their own script, which enables the button again when both
        ' repeaters hold rows. Everything inside the IsPostBack test runs only on the first GET;
        ' after that, control visibility and values come back from ViewState.
        Dim objGenFunction As New GenFunction
        objGenFunction.CheckSession()
        objGenFunction.RunScript(Me, "SetDataTable();", False)
        objGenFunction.RunScript(Me, "$('#" & cmdSave.ClientID & "').attr('disabled', 'disabled')", True)
        If Not Page.IsPostBack Then
            Try
                ' These lines set the entry view. The search panel and the saved-list panel start
                ' hidden, Cancel and the list-view close button are hidden, and the visit info
                ' panel shows. divview and cmdCancel are each set twice; the later assignment
                ' wins.
                divsearch.Visible = False
                divview.Visible = False
                cmdView.Visible = True
                cmdSave.Visible = True
                cmdCancel.Visible = True
                cmdClose.Visible = True
                divview.Visible = False
                cmdCancel.Visible = False
                divVisitInfo.Visible = True
                btnclose.Visible = False
                ' The visit date label shows today as day/abbreviated month/four-digit year,
                ' through GetDateString.
                lblVisitDate.InnerText = objGenFunction.GetDateString(Date.Now, "dd/MMM/yyyy")
                ' Both repeaters must be bound before any item command runs. Every handler and
                ' FooterClientID take the repeater's last child control as its footer entry row,
                ' and that row is only created when DataBind runs.
                Call FillRepeater()
                ' In a .NET custom format, "/" is the culture's date separator, so
                ' InstalledUICulture decides which character appears. filgrid later parses this
                ' text with the fixed pattern dd/MM/yyyy.
                txtFrom.Value = Date.Now().ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InstalledUICulture)
                txtTo.Value = Date.Now().ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InstalledUICulture)

            Catch ex As Exception
                ' A failure during the first load is only logged. The page still renders with
                ' whatever state was set before the exception.
                Dim Genfunc As New GenFunction
                Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' FillRepeater binds both repeaters to one empty three-column table. With no data rows, only
    ''' the header and footer templates are created, which gives each repeater its blank entry row.
    ''' It returns True on success and False after logging an exception; the callers in this class
    ''' ignore the result.
    ''' </summary>
    Private Function FillRepeater() As Boolean
        Try
            Dim dt As New DataTable

            dt.Columns.Add("SLno")
            dt.Columns.Add("ITEMCODE")
            dt.Columns.Add("LDN_DQTY")

            'RptItemSelection
            rptItemSelection.DataSource = dt
            rptItemSelection.DataBind()
            'RptProduction
            RptProduction.DataSource = dt
            RptProduction.DataBind()
            Return True
        Catch ex As Exception
            Dim Genfunc As New GenFunction
            Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    'Client id of a control in the repeater's footer (the entry row).
    Private Function FooterClientID(ByVal rpt As Repeater, ByVal id As String) As String
        ' The repeater's last child is its footer item. FindControl on Controls(0), which is not a
        ' naming container itself, searches that child's naming container, which is the footer
        ' item. The repeater must already be bound, and the id must exist in the footer, or the
        ' chained call throws.
        Return rpt.Controls(rpt.Controls.Count - 1).Controls(0).FindControl(id).ClientID
    End Function

    ''' <summary>
    ''' This method registers a script block on the page. Despite its name, addScriptTag only
    ''' chooses whether the script is deferred to jQuery's document-ready. The script element itself
    ''' always comes from the final True passed to RegisterClientScriptBlock.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional addScriptTag As Boolean = False)
        If (addScriptTag = True) Then
            ' Deferring to document-ready lets scripts that look up footer elements by client id
            ' run after those elements exist in the page.
            Script = "$(document).ready(function() {   " & _
                        Script & _
                        "});"
        End If
        ' RegisterClientScriptBlock ignores a second block with the same type and key. The key is
        ' a timestamp to the second followed by the next Rnd value, a Single in [0,1). That keeps
        ' several calls within one request from dropping each other.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    'Item control
    Protected Sub rptItemSelection_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptItemSelection.ItemCommand

        ' This handler processes commands for the consumed-items list. The server keeps no table
        ' across requests: each row's values live in hidden inputs in the rendered item. Every
        ' command rebuilds a fresh DataTable from those inputs, applies the change and rebinds, so
        ' the hidden fields are the only source of truth.
        Dim tbl As DataTable
        Dim row As DataRow
        Dim retSlno, i As Integer

        Try
            tbl = New DataTable()
            retSlno = 0

            ' Columns.Add with only a name creates String columns. Every value, serial numbers
            ' included, is therefore compared as text in the Select filters below.
            tbl.Columns.Add("SLno")
            tbl.Columns.Add("ITEMCODE")
            tbl.Columns.Add("ITEMNAME")
            tbl.Columns.Add("LLN_STOCK")
            tbl.Columns.Add("LDN_DQTY")
            tbl.Columns.Add("EditMode")
            tbl.Columns.Add("RemoveMode")
            tbl.Columns.Add("SaveMode")
            tbl.Columns.Add("LDN_SLNO")
            ' Added is cleared on every command and set to "Y" only after a successful AddRow.
            ' SaveGeneratedItems calls this handler directly and reads the flag afterwards to
            ' learn whether the pending footer entry was accepted.
            ViewState("Added") = ""

            Select Case e.CommandName

                Case "AddRow"

                    ' AddRow sets the mode to "E" before anything else. The edit-or-new test below
                    ' therefore turns only on whether the footer's hidden serial matches a row in
                    ' the rebuilt table.
                    hdnMode.Value = "E"

                    ' The footer entry is validated in a fixed order: name present, quantity
                    ' present, quantity above zero, item code chosen. The first failure shows a
                    ' warning, focuses the field and returns without rebinding, so the list stays
                    ' as it was rendered.
                    With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                        If DirectCast(.FindControl("txtITEMS"), System.Web.UI.WebControls.TextBox).Text = "" Then
                            RunScript("ShowError('Warning','Item Name cannot be blank');")
                            .FindControl("txtITEMS").Focus()
                            Return
                        End If
                        If DirectCast(.FindControl("txtQTY"), System.Web.UI.WebControls.TextBox).Text = "" Then
                            RunScript("ShowError('Warning','Quantity cannot be blank');")
                            .FindControl("txtQTY").Focus()
                            Return
                        End If
                        ' A non-numeric quantity such as "abc" makes Convert.ToDecimal throw. The
                        ' outer Catch then shows the exception message as the warning instead of
                        ' one of these texts.
                        If Convert.ToDecimal(DirectCast(.FindControl("txtQTY"), System.Web.UI.WebControls.TextBox).Text) <= 0 Then
                            RunScript("ShowError('Warning','Quantity cannot be zero');")
                            .FindControl("txtQTY").Focus()
                            Return
                        End If
                        ' The hidden list field holds the code of the item chosen for the footer.
                        ' If only a name is typed and this field is empty, the entry is rejected
                        ' as not a valid item.
                        If DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            RunScript("ShowError('Warning','Please enter a valid item');")
                            .FindControl("txtITEMS").Focus()
                            Return
                        End If
                    End With

                    With rptItemSelection
                        tbl.Clear()
                        ' Existing rows are copied in display order and renumbered from 1. Rows
                        ' shown with serials 1, 2, 4 come back as 1, 2, 3, so any serial held
                        ' elsewhere refers to the position, not a fixed id.
                        For i = 0 To rptItemSelection.Items.Count - 1
                            row = tbl.NewRow()
                            retSlno = retSlno + 1
                            row("SLno") = retSlno
                            row("ITEMCODE") = DirectCast(.Items(i).FindControl("hidItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ITEMNAME") = DirectCast(.Items(i).FindControl("hidItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("LLN_STOCK") = DirectCast(.Items(i).FindControl("hidstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("LDN_DQTY") = DirectCast(.Items(i).FindControl("hidQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                            row("EditMode") = DirectCast(.Items(i).FindControl("hidEdit"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("RemoveMode") = DirectCast(.Items(i).FindControl("hidRemove"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("SaveMode") = DirectCast(.Items(i).FindControl("hidSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            ' LDN_SLNO carries the row's earlier stored serial from hdnoldslno.
                            ' SaveGeneratedItems sends it as oldslno, and 0 when it is empty.
                            row("LDN_SLNO") = DirectCast(.Items(i).FindControl("hdnoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            tbl.Rows.Add(row)

                        Next
                    End With

                    With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                        ' There are three outcomes. If the footer serial matches a row, that row
                        ' is edited in place: a footer serial of "2" with rows 1–3 updates row 2
                        ' and sets EditMode to 1. Otherwise, if the chosen code is not yet listed,
                        ' a new row gets serial n+1. Otherwise the item is a duplicate and is
                        ' refused.
                        If Not (tbl.Select("SLno='" & DirectCast(.FindControl("hidFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0) And hdnMode.Value = "E" Then
                            ' Clearing the mode here means the next AddRow starts again from the
                            ' "E" set at its start.
                            hdnMode.Value = ""
                            row = tbl.Select("SLno='" & DirectCast(.FindControl("hidFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").FirstOrDefault()

                            row("EditMode") = 1
                        ElseIf tbl.Select("ITEMCODE='" & DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                            ' A new row starts with all three mode flags at 0. It receives the
                            ' next serial after the copied rows: with three rows copied, retSlno
                            ' becomes 4.
                            row = tbl.NewRow()
                            retSlno = retSlno + 1
                            row("SlNo") = retSlno
                            row("EditMode") = 0
                            row("RemoveMode") = 0
                            row("SaveMode") = 0
                        Else
                            RunScript("ShowError('Warning','Item already added');")
                            .FindControl("txtITEMS").Focus()
                            Return
                        End If

                        ' Val reads only the leading number, so "12kg" gives 12 and an empty stock
                        ' gives 0. A quantity equal to the live stock passes. For example,
                        ' quantity 5 against stock 3 is refused, and 5 against 5 is kept.
                        If Val(DirectCast(.FindControl("txtQTY"), System.Web.UI.WebControls.TextBox).Text) > Val(DirectCast(.FindControl("txtstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value) Then
                            RunScript("ShowError('Warning','Consumed item quantiy should be less than the live stock');")
                            .FindControl("txtQTY").Focus()
                            Return
                        End If

                        ' For an edit, row is the DataRow already in tbl, so these assignments
                        ' change it in place. For a new row, they fill the row before it is added.
                        row("ITEMCODE") = DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        row("ITEMNAME") = DirectCast(.FindControl("txtITEMS"), System.Web.UI.WebControls.TextBox).Text

                        row("LLN_STOCK") = DirectCast(.FindControl("txtstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        row("LDN_DQTY") = DirectCast(.FindControl("txtQTY"), System.Web.UI.WebControls.TextBox).Text
                        row("LDN_SLNO") = DirectCast(.FindControl("txtoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' A new row's code was already shown to be absent at the ElseIf, so the
                        ' row is added here. An edited row whose code is unchanged is found by
                        ' this Select and is not added a second time.
                        If tbl.Select("ITEMCODE='" & DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                            tbl.Rows.Add(row)
                        End If
                        tbl.AcceptChanges()
                        rptItemSelection.DataSource = tbl
                        ' Rebinding with the full table recreates every item and a fresh footer.
                        ' The focus calls below must therefore look the footer up again rather
                        ' than reuse the earlier one.
                        rptItemSelection.DataBind()
                        ViewState("Added") = "Y"
                        rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS").Focus()
                        ' The save button is enabled only while both lists have at least one row.
                        ' The same check follows every command in both handlers so the button
                        ' state tracks the combined lists.
                        If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                            RunScript("$('#cmdSave').removeAttr('disabled')")
                        Else
                            RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                        End If
                        rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS").Focus()
                    End With

                ' DeleteRow rebuilds the table without the row whose hidden serial equals the
                ' command argument. It renumbers what is left, so deleting "2" from 1, 2, 3 leaves
                ' rows 1 and 2, the old third row now numbered 2.
                Case "DeleteRow"
                    With rptItemSelection
                        tbl.Clear()
                        For i = 0 To rptItemSelection.Items.Count - 1
                            If Not (e.CommandArgument = DirectCast(.Items(i).FindControl("hidSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value) Then
                                row = tbl.NewRow()
                                retSlno = retSlno + 1
                                row("SLno") = retSlno
                                row("ITEMCODE") = DirectCast(.Items(i).FindControl("hidItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("ITEMNAME") = DirectCast(.Items(i).FindControl("hidItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("LLN_STOCK") = DirectCast(.Items(i).FindControl("hidstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("LDN_DQTY") = DirectCast(.Items(i).FindControl("hidQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                row("EditMode") = DirectCast(.Items(i).FindControl("hidEdit"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                ' RemoveMode is left out here and set just below, after the row's
                                ' command argument and saved flag are checked.
                                row("SaveMode") = DirectCast(.Items(i).FindControl("hidSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("LDN_SLNO") = DirectCast(.Items(i).FindControl("hdnoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                If (e.CommandArgument = DirectCast(.Items(i).FindControl("hidSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value And CType(DirectCast(.Items(i).FindControl("hidSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, Double) = 1) Then
                                    row("RemoveMode") = 1
                                Else
                                    row("RemoveMode") = DirectCast(.Items(i).FindControl("hidRemove"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                End If

                                tbl.Rows.Add(row)
                            End If

                        Next
                        tbl.AcceptChanges()
                        rptItemSelection.DataSource = tbl
                        rptItemSelection.DataBind()
                        rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS").Focus()
                        If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                            RunScript("$('#cmdSave').removeAttr('disabled')")
                        Else
                            RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                        End If
                    End With

                ' EditRow does not change the list. It copies the chosen row's values into the
                ' footer entry fields, and the next AddRow then writes them back over that row.
                ' tbl has no rows at this point, so the Select below counts zero and the copy runs
                ' for the matching row.
                Case "EditRow"
                    hdnMode.Value = "E"

                    With rptItemSelection

                        tbl.Clear()
                        'item already added in an existing row
                        For i = 0 To rptItemSelection.Items.Count - 1
                            If e.CommandArgument = DirectCast(.Items(i).FindControl("hidSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value Then
                                With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                                    If tbl.Select("ITEMCODE='" & DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                                        ' The active-list field gets the item name, alongside the
                                        ' visible name box and the hidden code field.
                                        DirectCast(.FindControl("txtITEMactiveList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(rptItemSelection.Items(i).FindControl("hidItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                        DirectCast(.FindControl("txtITEMS"), System.Web.UI.WebControls.TextBox).Text = DirectCast(rptItemSelection.Items(i).FindControl("hidItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        DirectCast(.FindControl("txtITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(rptItemSelection.Items(i).FindControl("hidItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                        DirectCast(.FindControl("txtstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(rptItemSelection.Items(i).FindControl("hidstock"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        DirectCast(.FindControl("txtQTY"), System.Web.UI.WebControls.TextBox).Text = DirectCast(rptItemSelection.Items(i).FindControl("hidQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                        ' The footer serial records which row is being edited.
                                        ' AddRow matches it at the SLno test and updates that row
                                        ' instead of adding a new one.
                                        DirectCast(.FindControl("hidFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(rptItemSelection.Items(i).FindControl("hidSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value


                                        ' The row's earlier stored serial moves into the footer,
                                        ' so it survives the edit and reaches oldslno on save.
                                        DirectCast(.FindControl("txtoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(rptItemSelection.Items(i).FindControl("hdnoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                    End If
                                    rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS").Focus()
                                End With
                            End If
                        Next


                        tbl.AcceptChanges()
                    End With


                    ' This script is deferred to document-ready so the footer name box exists when
                    ' it is focused and clicked. Its client id is resolved through FooterClientID.
                    RunScript("$('#" & FooterClientID(rptItemSelection, "txtITEMS") & "').focus();$('#" & FooterClientID(rptItemSelection, "txtITEMS") & "').click();", True)
                    If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                        RunScript("$('#cmdSave').removeAttr('disabled')")
                    Else
                        RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                    End If

                ' clearBaseRow empties only the visible name and quantity boxes, and only on the
                ' client. The footer's hidden fields, such as the item code, stock and footer
                ' serial, are left as they were.
                Case "clearBaseRow"
                    RunScript("$('#" & FooterClientID(rptItemSelection, "txtITEMS") & "').val('');$('#" & FooterClientID(rptItemSelection, "txtQTY") & "').val('');$('#" & FooterClientID(rptItemSelection, "txtITEMS") & "').focus();", True)
                    If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                        RunScript("$('#cmdSave').removeAttr('disabled')")
                    Else
                        RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                    End If
                    rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS").Focus()
            End Select

        Catch ex As Exception
            ' JavaScriptStringEncode escapes quotes and line breaks in the message. That keeps it
            ' valid inside the single-quoted argument of ShowError.
            RunScript("ShowError('Warning','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "');")
            Dim Genfunc As New GenFunction
            Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally

        End Try
    End Sub

    'Production Control
    Protected Sub RptProduction_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptProduction.ItemCommand

        ' This handler mirrors the consumed-items handler for the produced-items list, with
        ' Prod-prefixed columns and controls. It has no stock column and no live-stock check. It
        ' keeps its own mode field and its own ProdAdded flag.
        Dim tbl As DataTable
        Dim row As DataRow
        Dim retSlno, i As Integer

        Try
            tbl = New DataTable()
            retSlno = 0

            tbl.Columns.Add("ProdSLno")
            tbl.Columns.Add("ProdITEMCODE")
            tbl.Columns.Add("ProdITEMNAME")
            tbl.Columns.Add("ProdLDN_DQTY")
            tbl.Columns.Add("ProdEditMode")
            tbl.Columns.Add("ProdRemoveMode")
            tbl.Columns.Add("ProdSaveMode")
            tbl.Columns.Add("ProdLDN_SLNO")
            ' ProdAdded is cleared on every command and set to "Y" only after a successful add.
            ' Nothing in this class reads it back.
            ViewState("ProdAdded") = ""

            Select Case e.CommandName

                Case "AddRow"

                    ' As in the other list, the mode is set before validation. The in-place edit
                    ' test then depends only on the footer's hidden production serial.
                    hdnprodMode.Value = "E"

                    With RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0)
                        If DirectCast(.FindControl("txtprodITEMS"), System.Web.UI.WebControls.TextBox).Text = "" Then
                            RunScript("ShowError('Warning','Item Name cannot be blank');")
                            .FindControl("txtprodITEMS").Focus()
                            Return
                        End If
                        If DirectCast(.FindControl("txtprodQTY"), System.Web.UI.WebControls.TextBox).Text = "" Then
                            RunScript("ShowError('Warning','Quantity cannot be blank');")
                            .FindControl("txtprodQTY").Focus()
                            Return
                        End If
                        ' A non-numeric production quantity throws in Convert.ToDecimal. The outer
                        ' Catch shows the exception text as the warning.
                        If Convert.ToDecimal(DirectCast(.FindControl("txtprodQTY"), System.Web.UI.WebControls.TextBox).Text) <= 0 Then
                            RunScript("ShowError('Warning','Quantity cannot be zero');")
                            .FindControl("txtprodQTY").Focus()
                            Return
                        End If

                        If DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            RunScript("ShowError('Warning','Please enter a valid item');")
                            .FindControl("txtprodITEMS").Focus()
                            Return
                        End If
                    End With

                    With RptProduction
                        tbl.Clear()
                        ' Rows are copied in display order and renumbered from 1, just as in the
                        ' consumed list. ProdSLno values are positions, not stable ids.
                        For i = 0 To RptProduction.Items.Count - 1
                            row = tbl.NewRow()
                            retSlno = retSlno + 1
                            row("ProdSLno") = retSlno
                            row("ProdITEMCODE") = DirectCast(.Items(i).FindControl("hidprodItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ProdITEMNAME") = DirectCast(.Items(i).FindControl("hidprodItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ProdLDN_DQTY") = DirectCast(.Items(i).FindControl("hidprodQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                            row("ProdEditMode") = DirectCast(.Items(i).FindControl("hidprodEdit"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ProdRemoveMode") = DirectCast(.Items(i).FindControl("hidprodRemove"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ProdSaveMode") = DirectCast(.Items(i).FindControl("hidprodSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            row("ProdLDN_SLNO") = DirectCast(.Items(i).FindControl("hdnprodoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                            tbl.Rows.Add(row)

                        Next
                    End With

                    With RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0)
                        ' Same three-way choice as the consumed list. A matching footer serial
                        ' edits that row and sets ProdEditMode to 1. A new code appends a row
                        ' numbered n+1. An existing code is refused as a duplicate.
                        If Not (tbl.Select("ProdSLno='" & DirectCast(.FindControl("hidprodFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0) And hdnprodMode.Value = "E" Then
                            hdnprodMode.Value = ""
                            row = tbl.Select("ProdSLno='" & DirectCast(.FindControl("hidprodFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").FirstOrDefault()

                            row("ProdEditMode") = 1
                        ElseIf tbl.Select("ProdITEMCODE='" & DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                            row = tbl.NewRow()
                            retSlno = retSlno + 1
                            row("ProdSlNo") = retSlno
                            row("ProdEditMode") = 0
                            row("ProdRemoveMode") = 0
                            row("ProdSaveMode") = 0
                        Else
                            RunScript("ShowError('Warning','Item already added');")
                            .FindControl("txtprodITEMS").Focus()
                            Return
                        End If
                        ' No stock check applies to produced items. Any positive quantity that
                        ' passed validation is written to the row.
                        row("ProdITEMCODE") = DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        row("ProdITEMNAME") = DirectCast(.FindControl("txtprodITEMS"), System.Web.UI.WebControls.TextBox).Text
                        row("ProdLDN_DQTY") = DirectCast(.FindControl("txtprodQTY"), System.Web.UI.WebControls.TextBox).Text
                        row("ProdLDN_SLNO") = DirectCast(.FindControl("txtprodoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' A new row is added here. An edited row with an unchanged code is already
                        ' in the table and is skipped.
                        If tbl.Select("ProdITEMCODE='" & DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                            tbl.Rows.Add(row)
                        End If
                        tbl.AcceptChanges()
                        RptProduction.DataSource = tbl
                        RptProduction.DataBind()
                        ' After the rebind, the footer is looked up again for focus, because
                        ' DataBind replaced every item, the footer included.
                        ViewState("ProdAdded") = "Y"
                        RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0).FindControl("txtprodITEMS").Focus()
                        If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                            RunScript("$('#cmdSave').removeAttr('disabled')")
                        Else
                            RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                        End If
                    End With

                ' DeleteRow drops the row whose hidden production serial equals the command
                ' argument. The remaining rows are renumbered from 1.
                Case "DeleteRow"
                    With RptProduction
                        tbl.Clear()
                        For i = 0 To RptProduction.Items.Count - 1
                            If Not (e.CommandArgument = DirectCast(.Items(i).FindControl("hidprodSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value) Then
                                row = tbl.NewRow()
                                retSlno = retSlno + 1
                                row("ProdSLno") = retSlno
                                row("ProdITEMCODE") = DirectCast(.Items(i).FindControl("hidprodItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("ProdITEMNAME") = DirectCast(.Items(i).FindControl("hidprodItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("ProdLDN_DQTY") = DirectCast(.Items(i).FindControl("hidprodQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                row("ProdEditMode") = DirectCast(.Items(i).FindControl("hidprodEdit"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                ' ProdRemoveMode is set after the production serial and saved flag
                                ' are checked, not copied with the other fields.
                                row("ProdSaveMode") = DirectCast(.Items(i).FindControl("hidprodSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                row("ProdLDN_SLNO") = DirectCast(.Items(i).FindControl("hdnprodoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                If (e.CommandArgument = DirectCast(.Items(i).FindControl("hidprodSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value And CType(DirectCast(.Items(i).FindControl("hidprodSaved"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, Double) = 1) Then
                                    row("ProdRemoveMode") = 1
                                Else
                                    row("ProdRemoveMode") = DirectCast(.Items(i).FindControl("hidprodRemove"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                End If

                                tbl.Rows.Add(row)
                            End If

                        Next
                        tbl.AcceptChanges()
                        RptProduction.DataSource = tbl
                        RptProduction.DataBind()
                        RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0).FindControl("txtprodITEMS").Focus()
                        If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                            RunScript("$('#cmdSave').removeAttr('disabled')")
                        Else
                            RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                        End If
                    End With

                ' EditRow loads the chosen row into the production footer fields. Unlike the
                ' consumed list, it registers no focus or click script for the footer name box.
                Case "EditRow"
                    hdnprodMode.Value = "E"

                    With RptProduction

                        tbl.Clear()
                        'item already added in an existing row
                        For i = 0 To RptProduction.Items.Count - 1
                            If e.CommandArgument = DirectCast(.Items(i).FindControl("hidprodSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value Then
                                With RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0)
                                    If tbl.Select("ProdITEMCODE='" & DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                                        DirectCast(.FindControl("txtprodITEMactiveList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(RptProduction.Items(i).FindControl("hidprodItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                                        DirectCast(.FindControl("txtprodITEMS"), System.Web.UI.WebControls.TextBox).Text = DirectCast(RptProduction.Items(i).FindControl("hidprodItemName"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        DirectCast(.FindControl("txtprodITEMhideList"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(RptProduction.Items(i).FindControl("hidprodItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        DirectCast(.FindControl("txtprodQTY"), System.Web.UI.WebControls.TextBox).Text = DirectCast(RptProduction.Items(i).FindControl("hidprodQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        ' The production footer serial marks the row being edited,
                                        ' so the next AddRow updates that row in place.
                                        DirectCast(.FindControl("hidprodFootItemSlno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(RptProduction.Items(i).FindControl("hidprodSLno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                        DirectCast(.FindControl("txtprodoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = DirectCast(RptProduction.Items(i).FindControl("hdnprodoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                                    End If
                                    RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0).FindControl("txtprodITEMS").Focus()
                                End With
                            End If
                        Next


                        tbl.AcceptChanges()
                    End With


                    If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                        RunScript("$('#cmdSave').removeAttr('disabled')")
                    Else
                        RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                    End If

                ' This only clears the visible production name and quantity on the client. The
                ' hidden code and footer serial keep their values.
                Case "clearBaseRow"
                    RunScript("$('#" & FooterClientID(RptProduction, "txtprodITEMS") & "').val('');$('#" & FooterClientID(RptProduction, "txtprodQTY") & "').val('');$('#" & FooterClientID(RptProduction, "txtprodITEMS") & "').focus();", True)
                    If RptProduction.Items.Count > 0 And rptItemSelection.Items.Count > 0 Then
                        RunScript("$('#cmdSave').removeAttr('disabled')")
                    Else
                        RunScript("$('#" & cmdSave.ClientID & "').attr('disabled','disabled')")
                    End If
                    RptProduction.Controls(RptProduction.Controls.Count - 1).Controls(0).FindControl("txtprodITEMS").Focus()
            End Select

        Catch ex As Exception
            ' Errors are shown to the user escaped for the single-quoted ShowError call, and also
            ' written to the log.
            RunScript("ShowError('Warning','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "');")
            Dim Genfunc As New GenFunction
            Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' initializeDatas rebinds both repeaters to empty tables, restoring empty lists with blank
    ''' footer entry rows. Exceptions are logged and not rethrown.
    ''' </summary>
    Public Sub initializeDatas()

        Try
            Call FillRepeater()

        Catch ex As Exception
            Dim Genfunc As New GenFunction
            Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' clear resets the entry area after a save or cancel. It empties the cancel serial field,
    ''' unbinds both repeaters, rebinds empty tables so the footers exist again, refocuses through a
    ''' client script and disables the save button.
    ''' </summary>
    Public Sub clear()
        Dim objGenFunction As New GenFunction
        Try

            hidslnocancel.Value = ""

            rptItemSelection.DataSource = Nothing
            rptItemSelection.DataBind()
            ' RptProduction
            RptProduction.DataSource = Nothing
            RptProduction.DataBind()

            ' The repeaters were bound to Nothing just above. This call rebinds empty tables so
            ' the footer entry rows are back for later commands.
            initializeDatas()
            RunScript("forFocusingCursor();")
            objGenFunction.RunScript(Me, "$('#" & cmdSave.ClientID & "').attr('disabled','disabled')", True)
        Catch ex As Exception
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' This is the save path. It first commits any entry still typed in the consumed-items footer.
    ''' It then builds a consumed list from the item rows and a received list from the production
    ''' rows, and passes both with an amendment header to InsertAmendingItems. On success, the entry
    ''' area is cleared.
    ''' </summary>
    Private Function SaveGeneratedItems() As Boolean
        Try
            Dim objDamage As New LLDamageEntryDto
            Dim objLaundryBLL As New LaundryBLL
            Dim objGenFunction As New GenFunction
            Dim objAmendment As New Cylaza.Sysatro.CAS.Core.LLAmendment
            Dim consumedList As New List(Of LLDamageEntrylist)
            Dim objissue As New LLissueReceiptDto
            Dim itemlist As New List(Of LLissueReceiptITEMdto)

            Dim retval As Boolean
            retval = False
            ' A name left in the footer is committed by raising the add command in code. The
            ' footer's imgAdd button supplies the command name and argument, and the footer item
            ' is passed as the event item. This reuses every validation and the duplicate check.
            If DirectCast(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtITEMS"), System.Web.UI.WebControls.TextBox).Text <> "" Then
                Dim btn As ImageButton
                Dim arg As CommandEventArgs
                Dim e As RepeaterCommandEventArgs

                btn = DirectCast(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("imgAdd"), ImageButton)
                arg = New CommandEventArgs(btn.CommandName, btn.CommandArgument)

                e = New RepeaterCommandEventArgs(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1), btn, arg)

                rptItemSelection_ItemCommand(btn, e)
                ' Any failed validation leaves Added empty. The handler has already shown its
                ' warning, so the save stops here without building anything.
                If ViewState("Added") <> "Y" Then Return False
            End If

            With rptItemSelection
                For i = 0 To rptItemSelection.Items.Count - 1

                    ' Each consumed row carries the HO and user from Session, its item code and
                    ' quantity from the row's hidden fields, the fixed remark "AMD" and cancel
                    ' flag "N".
                    Dim consumed As New LLDamageEntrylist
                    consumed.MHCode = Session("HoCode")
                    consumed.UserCode = Session("UserCode")
                    consumed.Itemcode = DirectCast(.Items(i).FindControl("hidItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                    consumed.Qty = DirectCast(.Items(i).FindControl("hidQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                    consumed.Remark = "AMD"
                    consumed.LDCCancel = "N"
                    ' Rows added in this amendment have no earlier stored serial and are sent with
                    ' oldslno 0. Rows loaded with one keep it.
                    If DirectCast(.Items(i).FindControl("hdnoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value <> "" Then
                        consumed.oldslno = DirectCast(.Items(i).FindControl("hdnoldslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                    Else
                        consumed.oldslno = 0
                    End If
                    consumedList.Add(consumed)
                Next
            End With
            objDamage.ItemList = consumedList

            ' The receipt header takes the remark "Damage" and the same session HO and user as the
            ' consumed rows.
            objissue.Remarks = "Damage"
            objissue.UserCode = Session("UserCode")
            objissue.MhCode = Session("HoCode")
            With RptProduction
                For i = 0 To RptProduction.Items.Count - 1
                    Dim generated As New LLissueReceiptITEMdto
                    ' Each produced row becomes a receipt item. The row's quantity goes in as
                    ' ReceivedQty.
                    generated.ItemCode = DirectCast(.Items(i).FindControl("hidprodItemCode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                    generated.ReceivedQty = DirectCast(.Items(i).FindControl("hidprodQty"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                    generated.MhCode = Session("HoCode")
                    itemlist.Add(generated)
                Next
            End With
            objissue.ItemList = itemlist

            objAmendment.MH_CODE = Session("HoCode")
            objAmendment.US_CODE = Session("UserCode")
            ' Only the consumed list is checked for rows before saving. The production list may be
            ' empty here, in which case the receipt carries no items.
            If rptItemSelection.Items.Count > 0 Then
                retval = objLaundryBLL.InsertAmendingItems(objDamage, objissue, objAmendment)
            Else
                retval = False
                RunScript("ShowError('Warning','No Data to Save.');")
            End If

            ' On success, clear() empties both lists before the messages are registered.
            ' cmdSave_Click then registers a disable script after this function returns.
            If retval = True Then
                clear()
                objGenFunction.RunScript(Me, "ShowError('Info','Items Generated Successfully ');", True)
                RunScript("$('#cmdSave').removeAttr('disabled');")
            Else
                RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');")
            End If
        Catch ex As Exception
            RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');")
            Dim Genfunc As New GenFunction
            Genfunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' The result of the save is ignored. The save button is disabled on the client after every
    ''' save attempt.
    ''' </summary>
    Protected Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveGeneratedItems()
        RunScript("$('#" & cmdSave.ClientID & "').attr('disabled', 'disabled')")
    End Sub

    ''' <summary>
    ''' Cancel applies to the amendment loaded by hidshow_Click. The work happens in
    ''' cancelamendeditems.
    ''' </summary>
    Protected Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        cancelamendeditems()


    End Sub

    ''' <summary>
    ''' cmdView_Click shows the search panel and loads the saved-amendment list for the current date
    ''' range at once.
    ''' </summary>
    Protected Sub cmdView_Click(sender As Object, e As EventArgs) Handles cmdView.Click
        divsearch.Visible = True
        RunScript("updateDates();", True)
        cmdCancel.Visible = False
        txtFrom.Focus()
        filgrid()
    End Sub
    ''' <summary>
    ''' filgrid loads saved amendments between the two entered dates into rptList and switches the
    ''' page to the list view. It returns no value, and callers ignore the result. Exceptions are
    ''' only logged, so a bad date or query failure leaves the view unchanged.
    ''' </summary>
    Private Function filgrid() As Boolean
        Dim objLaundryBLL As New LaundryBLL
        Dim objGenFunction As New GenFunction
        Dim Dt As New DataTable
        Dim Stdate, Eddate As Date
        Try
            If txtFrom.Value.Trim = "" Then
                ' Only the From box is tested. When it is empty, both boxes are reset to today. An
                ' empty To with a filled From is passed on as it is.
                txtFrom.Value = Date.Now().ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtTo.Value = Date.Now().ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            RunScript("updateDates();", True)
            ' ConvertToDate gets each box's text, the Date variable and the dd/MM/yyyy pattern.
            ' The two variables then bound the Getamendeddetails query.
            objGenFunction.ConvertToDate(txtFrom.Value, Stdate, "dd/MM/yyyy")
            objGenFunction.ConvertToDate(txtTo.Value, Eddate, "dd/MM/yyyy")
            DivDashBoardOP.Visible = False
            Dt = objLaundryBLL.Getamendeddetails(Stdate, Eddate)
            ' With rows, the list is bound and every entry control is hidden except btnclose,
            ' which leads back to the entry view.
            If Dt.Rows.Count > 0 Then
                divview.Visible = True
                rptList.DataSource = Dt
                rptList.DataBind()
                DivDashBoardOP.Visible = False
                divVisitInfo.Visible = False
                cmdView.Visible = False
                cmdSave.Visible = False
                cmdCancel.Visible = False
                cmdClose.Visible = False
                btnclose.Visible = True
                cmdCancel.Visible = False
            ElseIf Dt.Rows.Count <= 0 Then
                rptList.DataSource = Nothing
                rptList.DataBind()
                objGenFunction.RunScript(Me, "SetDataTable();", False)

                divview.Visible = True
                rptList.DataSource = Dt
                rptList.DataBind()
                DivDashBoardOP.Visible = False
                divVisitInfo.Visible = False
                cmdView.Visible = False
                cmdSave.Visible = False
                cmdCancel.Visible = False
                cmdClose.Visible = False
                btnclose.Visible = True
                txtFrom.Focus()
            Else
                DivDashBoardOP.Visible = False
                divview.Visible = False
                divVisitInfo.Visible = True
                cmdView.Visible = True
                cmdSave.Visible = True
                cmdCancel.Visible = False
                cmdClose.Visible = True
                btnclose.Visible = False
                divsearch.Visible = False
            End If

        Catch ex As Exception
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' btnclose_Click returns from the list or detail view to the entry view. It rebinds empty
    ''' repeaters, hides the amendment and converted panels, and restores the entry buttons with
    ''' Cancel hidden.
    ''' </summary>
    Protected Sub btnclose_Click(sender As Object, e As EventArgs) Handles btnclose.Click
        DivDashBoardOP.Visible = True

        divview.Visible = False
        divRepeater.Visible = True
        initializeDatas()
        divVisitInfo.Visible = True
        cmdView.Visible = True
        cmdSave.Visible = True
        cmdCancel.Visible = False
        cmdClose.Visible = True
        btnclose.Visible = False
        divamnd.Visible = False
        divproduct.Visible = True
        divconverted.Visible = False
        divRepeater.Visible = True
        divsearch.Visible = False
        ' The disabledate script is deferred to document-ready, after the entry panels are visible
        ' again.
        RunScript("disabledate();", True)
    End Sub

    ''' <summary>
    ''' hidshow_Click is the hidden button the list view triggers after putting an amendment serial
    ''' in hidamdslno. It loads that amendment's items and its converted items into read-only
    ''' repeaters and shows Cancel.
    ''' </summary>
    Protected Sub hidshow_Click(sender As Object, e As EventArgs) Handles hidshow.Click
        Dim objLaundryBLL As New LaundryBLL
        Dim Dt, Dt1 As New DataTable
        If hidamdslno.Value = "" Then
            RunScript("ShowError('Warning','Something went wrong ');")

        Else
            ' Dt holds the amendment items and decides whether anything is shown. Dt1 fills the
            ' converted-items repeater.
            Dt = objLaundryBLL.GetAmendmentItems(hidamdslno.Value)

            Dt1 = objLaundryBLL.GetAmendmentItemsfromhd(hidamdslno.Value)

            ' When the amendment returns no items, the view and all panels stay as they were, and
            ' no message is shown.
            If Dt.Rows.Count > 0 Then

                ' The amendment number is taken from the first item row. cancelamendeditems later
                ' passes it to cancelAmendingItems.
                hidianno.Value = Dt.Rows(0)("IAN_SLNO").ToString()
                DivDashBoardOP.Visible = True
                divamnd.Visible = True
                Rptamnd.DataSource = Dt
                Rptamnd.DataBind()
                divRepeater.Visible = False
                divproduct.Visible = False
                divconverted.Visible = True
                rptconv.DataSource = Dt1
                rptconv.DataBind()
                divview.Visible = False
                divVisitInfo.Visible = True
                cmdView.Visible = True
                cmdSave.Visible = False
                cmdCancel.Visible = True
                cmdClose.Visible = False
                btnclose.Visible = True
                hdnclose.Value = "1"
                divsearch.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' cancelamendeditems cancels the amendment shown by hidshow_Click, and only when its item
    ''' repeater has rows. On success, it clears the entry area, reloads the list for the current
    ''' date range and reopens the search panel.
    ''' </summary>
    Function cancelamendeditems() As Boolean
        Dim objLaundryBLL As New LaundryBLL
        Dim objGenFunction As New GenFunction
        dim retval As Boolean
        Try

            If (Rptamnd.Items.Count > 0) Then

                ' Cancellation is keyed only on hidianno, which was set when the amendment was
                ' loaded.
                retval = objLaundryBLL.cancelAmendingItems(hidianno.Value)

            Else
                retval = False
                RunScript("ShowError('Warning','No Data to Save.');")
            End If

            If retval = True Then
                clear()
                ' filgrid runs after clear() so the list is rebuilt for the same From and To
                ' dates, showing the state after the cancel.
                filgrid()
                objGenFunction.RunScript(Me, "ShowError('Info','Items Cancelled Successfully ');", True)
                divsearch.Visible = True
                RunScript("updateDates();", True)
            Else
                RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');")
            End If
        Catch ex As Exception
            RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');")
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally

        End Try
    End Function

    'Item lookup of the entry rows: the items whose name holds the text, with their code, name and live stock at the signed-in HO.
    <WebMethod(EnableSession:=True)>
    Public Shared Function GetItems(ByVal text As String) As List(Of String())
        ' This is a static page method. EnableSession lets it read HoCode from
        ' HttpContext.Current.Session. Each row becomes a three-string array in the order code,
        ' name, live stock. No matching rows yields an empty list.
        Dim items As New List(Of String())
        For Each row As DataRow In New LaundryBLL().GetItemsWithStock(text, HttpContext.Current.Session("HoCode")).Rows
            items.Add(New String() {row("ITEMCODE"), row("ITEMNAME"), row("LLN_STOCK")})
        Next
        Return items
    End Function

    ''' <summary>
    ''' Search reloads the saved-amendment list using whatever dates are currently in the From and
    ''' To boxes.
    ''' </summary>
    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        RunScript("updateDates();", True)
        filgrid()
    End Sub
End Class
