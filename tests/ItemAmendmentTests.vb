'The jobs of the Item Amendment screen, through the running site (bash run.sh test), and the rules they rest on.
'p is the grid: "" consumed items (rptItemSelection), "prod" generated items (RptProduction).
Public Class ItemAmendmentTests
    ''' <summary>
    ''' Taken once when the class loads; it is the dd/MM/yyyy form the From and To boxes are
    ''' compared with.
    ''' </summary>
    Private Shared ReadOnly Today As String = Date.Now.ToString("dd/MM/yyyy")

    Private Shared Function Grid(p As String) As String
        Return If(p = "", "rptItemSelection", "RptProduction")
    End Function

    'Saves an amendment that consumes 3 of an item with 10 and generates 4 of an item with none.
    Private Shared Function SaveAmendment(v As Visitor) As String()
        ' After the save, the used item should hold 7 and the made one 4; LastAmendment reads the
        ' newest ian_slno at this visitor's own HO, so other visitors' saves don't mix in.
        Dim used = v.NewItem(10), made = v.NewItem(0)
        v.AddItem("prod", made, "4")
        v.AddItem("", used, "3")
        v.Post("cmdSave")
        Return {used, made, v.LastAmendment()}
    End Function

    <Fact>
    Public Sub SignInStandInLetsOnlyASignedInUserOnTheScreen()
        ' With an empty user code the sign-in refuses, so the session has no user, and opening the
        ' screen ends on Login.aspx through the redirect the client follows.
        Dim v As New Visitor("")
        Assert.Contains("Enter a user code.", v.Html)
        v.Open("ItemAmendment.aspx")
        Assert.EndsWith("/Login.aspx", v.Url)
    End Sub

    <Fact>
    Public Sub OpenShowsTodayEmptyGridsAndSaveDisabled()
        Dim v As New Visitor
        Assert.EndsWith("/ItemAmendment.aspx", v.Url)
        ' The date box opens on today in dd/MMM/yyyy, and neither grid has hidden rows yet.
        Assert.Contains(Date.Now.ToString("dd/MMM/yyyy", Globalization.CultureInfo.InvariantCulture), v.Html)
        Assert.Empty(v.Values("hidItemCode"))
        Assert.Empty(v.Values("hidprodItemCode"))
        Assert.Contains("$('#cmdSave').attr('disabled', 'disabled')", v.Html)
        Assert.Contains("onclick=""location.href = 'Login.aspx'; return false;"" id=""cmdClose""", v.Html)
    End Sub

    <Fact>
    Public Sub LookupFindsItemsByPartOfNameWithTheirStockAtTheHo()
        Dim v As New Visitor, code = v.NewItem(40)
        ' Any part of the random code is in the name "Test " plus code, so exactly one item
        ' matches; a fresh visitor has another HO with no stock row, so the same item shows 0.
        Assert.Equal({code, "Test " & code, "40.00"}, Assert.Single(v.Lookup(code.Substring(2))))
        Assert.Equal("0", New Visitor().Lookup(code)(0)(2))
    End Sub

    <Theory, InlineData(""), InlineData("prod")>
    Public Sub AddRowAddsTheChosenItem(p As String)
        Dim v As New Visitor, code = v.NewItem(10)
        ' Each added row keeps its item code and quantity in hidden inputs named with the grid
        ' prefix.
        v.AddItem(p, code, "4")
        Assert.Equal({code}, v.Values("hid" & p & "ItemCode"))
        Assert.Equal({"4"}, v.Values("hid" & p & "Qty"))
    End Sub

    <Theory, InlineData(""), InlineData("prod")>
    Public Sub AddRowRefusesWhatTheRulesForbid(p As String)
        Dim v As New Visitor, code = v.NewItem(3)
        ' Each post keeps the inputs the previous answer rendered, so the checks are met one at a
        ' time: blank name, blank quantity, zero, a name typed without a looked-up code, then a
        ' repeated item.
        v.Post("img" & p & "Add")
        Assert.Contains("ShowError('Warning','Item Name cannot be blank')", v.Html)
        v.Post("img" & p & "Add", "txt" & p & "ITEMS", "Test")
        Assert.Contains("ShowError('Warning','Quantity cannot be blank')", v.Html)
        v.Post("img" & p & "Add", "txt" & p & "QTY", "0")
        Assert.Contains("ShowError('Warning','Quantity cannot be zero')", v.Html)
        v.Post("img" & p & "Add", "txt" & p & "QTY", "1")
        Assert.Contains("ShowError('Warning','Please enter a valid item')", v.Html)
        v.AddItem(p, code, "1")
        v.AddItem(p, code, "2")
        Assert.Contains("ShowError('Warning','Item already added')", v.Html)
        If p = "" Then
            ' Only the consumed grid checks live stock, so asking 4 against 3 held is refused; in
            ' the end only the first row, with quantity 1, remains.
            v.AddItem(p, v.NewItem(3), "4")
            Assert.Contains("ShowError('Warning','Consumed item quantiy should be less than the live stock')", v.Html)
        End If
        Assert.Equal({"1"}, v.Values("hid" & p & "Qty"))
    End Sub

    <Theory, InlineData(""), InlineData("prod")>
    Public Sub EditRowLoadsTheRowAndAddRowReplacesIt(p As String)
        Dim v As New Visitor, first = v.NewItem(10), second = v.NewItem(10)
        v.AddItem(p, first, "2")
        v.AddItem(p, second, "3")
        ' Edit loads the first row into the entry boxes, and the next Add writes quantity 5 back
        ' into that row in place, keeping the order.
        v.Post(v.Links(Grid(p), "lnkEdit")(0))
        Assert.Equal({"Test " & first}, v.Values("txt" & p & "ITEMS"))
        Assert.Equal({"2"}, v.Values("txt" & p & "QTY"))
        v.Post("img" & p & "Add", "txt" & p & "QTY", "5")
        Assert.Equal({first, second}, v.Values("hid" & p & "ItemCode"))
        Assert.Equal({"5", "3"}, v.Values("hid" & p & "Qty"))
    End Sub

    <Theory, InlineData(""), InlineData("prod")>
    Public Sub DeleteRowRemovesItAndRenumbersTheRest(p As String)
        Dim v As New Visitor, first = v.NewItem(10), second = v.NewItem(10)
        v.AddItem(p, first, "2")
        v.AddItem(p, second, "3")
        ' Deleting the first row leaves the second one, renumbered to 1.
        v.Post(v.Links(Grid(p), "lnkDelete")(0))
        Assert.Equal({second}, v.Values("hid" & p & "ItemCode"))
        Assert.Equal({"1"}, v.Values("hid" & p & "SLno"))
    End Sub

    <Theory, InlineData(""), InlineData("prod")>
    Public Sub ClearEmptiesTheEntryBoxesThatThePageRenders(p As String)
        Dim v As New Visitor
        ' Clear is posted with text in both boxes; the answer carries script that empties them by
        ' client ID, which is the input name with $ turned into _.
        v.Post(v.Links(Grid(p), "lnkClear")(0), "txt" & p & "ITEMS", "Test", "txt" & p & "QTY", "2")
        Assert.Contains("$('#" & v.Name("txt" & p & "ITEMS").Replace("$", "_") & "').val('');$('#" & v.Name("txt" & p & "QTY").Replace("$", "_") & "').val('')", v.Html)
    End Sub

    <Fact>
    Public Sub SaveAddsTheFilledEntryRowAndMovesTheStock()
        Dim v As New Visitor, used = v.NewItem(10), made = v.NewItem(0)
        v.AddItem("prod", made, "4")
        ' The consumed item is only in the entry boxes, not added, and Save still takes it: 10 - 3
        ' = 7 and 0 + 4 = 4, and the grids are emptied.
        v.Post("cmdSave", v.Entry("", used, "3"))
        Assert.Contains("ShowError('Info','Items Generated Successfully ')", v.Html)
        Assert.Equal(7D, v.Stock(used))
        Assert.Equal(4D, v.Stock(made))
        Assert.Empty(v.Values("hidprodItemCode"))
    End Sub

    <Fact>
    Public Sub SaveWithNothingConsumedSavesNothing()
        Dim v As New Visitor, made = v.NewItem(0)
        v.AddItem("prod", made, "4")
        ' Without a consumed row nothing is written, so the generated item stays at 0.
        v.Post("cmdSave")
        Assert.Contains("ShowError('Warning','No Data to Save.')", v.Html)
        Assert.Equal(0D, v.Stock(made))
    End Sub

    <Fact>
    Public Sub ViewAndSearchListTheAmendmentsFromDateToDate()
        Dim v As New Visitor, ian = SaveAmendment(v)(2)
        v.Post("cmdView")
        Assert.Equal({Today}, v.Values("txtFrom"))
        Assert.Equal({Today}, v.Values("txtTo"))
        Assert.Contains("data-slno='" & ian & "'", v.Html)
        ' A window of the two days before today leaves out today's amendment; today to today finds
        ' it again, so both ends count.
        v.Post("btnSearch", "txtFrom", Date.Now.AddDays(-2).ToString("dd/MM/yyyy"), "txtTo", Date.Now.AddDays(-1).ToString("dd/MM/yyyy"))
        Assert.DoesNotContain("data-slno='" & ian & "'", v.Html)
        v.Post("btnSearch", "txtFrom", Today, "txtTo", Today)
        Assert.Contains("data-slno='" & ian & "'", v.Html)
    End Sub

    <Fact>
    Public Sub OpenAmendmentShowsItsConsumedAndGeneratedItems()
        Dim v As New Visitor, saved = SaveAmendment(v)
        v.Post("cmdView")
        ' Opening posts the amendment's number through hidden fields, and its consumed 3 and
        ' generated 4 show with their names.
        v.Post("hidshow", "hidamdslno", saved(2))
        Assert.Matches("<td>" & saved(0) & "</td><td>Test " & saved(0) & "</td><td>3.00</td>", v.Html)
        Assert.Matches("<td>" & saved(1) & "</td><td>Test " & saved(1) & "</td><td>4.00</td>", v.Html)
        Assert.Contains("id=""cmdCancel""", v.Html)
    End Sub

    <Fact>
    Public Sub CancelPutsTheStockBackAndTakesItOffTheList()
        Dim v As New Visitor, saved = SaveAmendment(v)
        v.Post("cmdView")
        v.Post("hidshow", "hidamdslno", saved(2))
        ' Cancelling returns 7 to 10 and 4 to 0, and the list drops the amendment because it shows
        ' only those not cancelled.
        v.Post("cmdCancel")
        Assert.Contains("ShowError('Info','Items Cancelled Successfully ')", v.Html)
        Assert.Equal(10D, v.Stock(saved(0)))
        Assert.Equal(0D, v.Stock(saved(1)))
        Assert.DoesNotContain("data-slno='" & saved(2) & "'", v.Html)
    End Sub

    <Fact>
    Public Sub CloseViewGoesBackToEntry()
        Dim v As New Visitor
        v.Post("cmdView")
        Assert.Contains("id=""tblList""", v.Html)
        ' Closing the list brings back the entry form with its one item box and its date script.
        v.Post("btnclose")
        Assert.DoesNotContain("id=""tblList""", v.Html)
        Assert.Single(v.Values("txtITEMS"))
        Assert.Contains("disabledate();", v.Html)
    End Sub
End Class
