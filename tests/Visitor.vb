'A visitor of the running site, signed in through the stand-in at an HO of its own. It posts the
'screen's form back as a browser does (hidden fields included) and reads what comes back.
'Its items and their stock are made in the database for it alone.
Public Class Visitor
    Private Const Db As String = "Host=127.0.0.1;Database=laundry;Username=laundry;Password=laundry"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public ReadOnly HoCode As String = "H" & Guid.NewGuid().ToString("N").Substring(0, 9)
    Public Html As String
    Public Url As String

    Public Sub New(Optional userCode As String = "TESTER")
        Open("Login.aspx")
        Post("btnSignIn", "txtUserCode", userCode, "txtHoCode", HoCode)
    End Sub

    Public Sub Open(path As String)
        Read(client.GetAsync(path).Result)
    End Sub

    Private Sub Read(answer As HttpResponseMessage)
        Html = WebUtility.HtmlDecode(answer.Content.ReadAsStringAsync().Result)
        Url = answer.RequestMessage.RequestUri.ToString()
    End Sub

    'Full name of the input named name, or ending in $name (a repeater's footer box).
    Public Function Name(shortName As String) As String
        Dim found = Regex.Match(Html, "name=""([^""]*\$)?" & Regex.Escape(shortName) & """")
        Return If(found.Success, found.Value.Substring(6).TrimEnd(""""c), shortName)
    End Function

    'Values of the inputs named name or ending in $name, in the page's order.
    Public Function Values(shortName As String) As String()
        Return Regex.Matches(Html, "<input[^>]*name=""([^""]*\$)?" & shortName & """[^>]*>").
            Select(Function(m) Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value).ToArray()
    End Function

    'Postback targets of the links of a repeater, such as lnkEdit of each row, in the page's order.
    Public Function Links(grid As String, link As String) As String()
        Return Regex.Matches(Html, "__doPostBack\('(" & grid & "\$\w+\$" & link & ")'").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    'Posts the form with its inputs as they stand and the pairs (name, value) over them, clicking
    'button: a submit button, an image button, or else a link's postback target.
    Public Sub Post(button As String, ParamArray pairs() As String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim field = Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value
            Dim type = Regex.Match(input.Value, "type=""([^""]*)""").Groups(1).Value
            If field <> "" AndAlso type <> "submit" AndAlso type <> "image" Then form(field) = Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value
        Next
        For i = 0 To pairs.Length - 1 Step 2
            form(Name(pairs(i))) = pairs(i + 1)
        Next
        Dim target = Name(button)
        Dim clicked = Regex.Match(Html, "<input[^>]*name=""" & Regex.Escape(target) & """[^>]*>").Value
        If clicked.Contains("type=""image""") Then
            form(target & ".x") = "1"
            form(target & ".y") = "1"
        ElseIf clicked <> "" Then
            form(target) = "x"
        Else
            form("__EVENTTARGET") = button
        End If
        Read(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Sub

    'The item lookup as the entry rows call it: code, name and live stock of each item whose name holds the text.
    Public Function Lookup(text As String) As String()()
        Dim answer = client.PostAsync("ItemAmendment.aspx/GetItems", New StringContent(JsonSerializer.Serialize(New With {text}), Encoding.UTF8, "application/json")).Result
        Return JsonDocument.Parse(answer.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").Deserialize(Of String()())()
    End Function

    'The boxes of a grid's entry row (p: "" consumed, "prod" generated) as the lookup fills them when its first item is chosen.
    Public Function Entry(p As String, text As String, qty As String) As String()
        Dim item = Lookup(text)(0)
        Dim pairs As New List(Of String) From {"txt" & p & "ITEMS", item(1), "txt" & p & "ITEMhideList", item(0), "txt" & p & "ITEMactiveList", item(1), "txt" & p & "QTY", qty}
        If p = "" Then pairs.AddRange({"txtstock", item(2)})
        Return pairs.ToArray()
    End Function

    Public Sub AddItem(p As String, text As String, qty As String)
        Post("img" & p & "Add", Entry(p, text, qty))
    End Sub

    'A new item with this live stock at the visitor's HO; its name holds its code.
    Public Function NewItem(stock As Decimal) As String
        Dim code = "T" & Guid.NewGuid().ToString("N").Substring(0, 9)
        Sql("INSERT INTO ll_item VALUES (@p0, 'Test ' || @p0)", code)
        Sql("INSERT INTO ll_live_stock VALUES (@p0, @p1, @p2)", HoCode, code, stock)
        Return code
    End Function

    Public Function Stock(code As String) As Decimal
        Return Sql("SELECT lln_stock FROM ll_live_stock WHERE mh_code = @p0 AND item_code = @p1", HoCode, code)
    End Function

    Public Function LastAmendment() As String
        Return Sql("SELECT max(ian_slno) FROM ll_amendment WHERE mh_code = @p0", HoCode).ToString()
    End Function

    Private Shared Function Sql(text As String, ParamArray values() As Object) As Object
        Using con As New NpgsqlConnection(Db)
            con.Open()
            Dim cmd As New NpgsqlCommand(text, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Class
