Namespace Cylaza.Sysatro.CAS.Core

    'Linen stock data of the laundry, in PostgreSQL (App_Data/schema.sql).
    Public Class LaundryBLL

        ''' <summary>
        ''' Read once per instance from the "Laundry" connection string; each query opens its own
        ''' connection with it.
        ''' </summary>
        Private ReadOnly connectionString As String = ConfigurationManager.ConnectionStrings("Laundry").ConnectionString

        'A command whose values are the parameters @p0, @p1, ... in their order.
        Private Function NewCommand(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i = 0 To values.Length - 1
                ' The name "p" & i binds to @p0, @p1 and so on in the SQL, so values must be
                ' passed in the order their placeholders are numbered.
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd
        End Function

        Private Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            ' Connection and reader are disposed once the table is loaded, so the returned
            ' DataTable holds no link to the database.
            Using con As New NpgsqlConnection(connectionString)
                con.Open()
                Using reader = NewCommand(con, sql, values).ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return table
        End Function

        'Runs the work in one transaction: all of it, or nothing and False.
        Private Function InTransaction(ByVal work As Func(Of NpgsqlConnection, Boolean)) As Boolean
            Try
                Using con As New NpgsqlConnection(connectionString)
                    con.Open()
                    Using tran = con.BeginTransaction()
                        ' Returning from inside the Using disposes the uncommitted transaction,
                        ' which rolls back every statement work ran; an exception does the same.
                        If Not work(con) Then Return False
                        tran.Commit()
                        Return True
                    End Using
                End Using
            Catch ex As Exception
                ' Any failure, whether in opening, in work or in commit, is logged and reported as
                ' False instead of thrown.
                Dim Genfunc As New GenFunction
                Genfunc.AddToLogFile("Method : LaundryBLL , Exception: " & ex.Message, ex, "", "")
                Return False
            End Try
        End Function

        Public Function InsertAmendingItems(ByVal damage As LLDamageEntryDto, ByVal issue As LLissueReceiptDto, ByVal amendment As LLAmendment) As Boolean
            Return InTransaction(
                Function(con)
                    ' The header row comes first because its generated ian_slno ties every damage
                    ' and receipt row to this amendment.
                    Dim ianSlno = NewCommand(con, "INSERT INTO ll_amendment (mh_code, us_code) VALUES (@p0, @p1) RETURNING ian_slno",
                                             amendment.MH_CODE, amendment.US_CODE).ExecuteScalar()
                    For Each item In damage.ItemList
                        NewCommand(con, "INSERT INTO ll_damage_entry (ian_slno, mh_code, us_code, item_code, ldn_dqty, ldn_remark, ldc_cancel, ldn_oldslno) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                                   ianSlno, item.MHCode, item.UserCode, item.Itemcode, item.Qty, item.Remark, item.LDCCancel, item.oldslno).ExecuteNonQuery()
                        ' Each consumed quantity is taken off that HO's stock row, so stock 10
                        ' with Qty 3 leaves 7; if the HO has no stock row for the item, nothing
                        ' changes.
                        NewCommand(con, "UPDATE ll_live_stock SET lln_stock = lln_stock - @p0 WHERE mh_code = @p1 AND item_code = @p2",
                                   item.Qty, item.MHCode, item.Itemcode).ExecuteNonQuery()
                    Next
                    ' The receipt header is also tied to ianSlno, and its lrn_slno links the item
                    ' rows below.
                    Dim lrnSlno = NewCommand(con, "INSERT INTO ll_receipt (ian_slno, mh_code, us_code, lrn_remarks) VALUES (@p0, @p1, @p2, @p3) RETURNING lrn_slno",
                                             ianSlno, issue.MhCode, issue.UserCode, issue.Remarks).ExecuteScalar()
                    For Each item In issue.ItemList
                        NewCommand(con, "INSERT INTO ll_receipt_item (lrn_slno, mh_code, item_code, lri_rqty) VALUES (@p0, @p1, @p2, @p3)",
                                   lrnSlno, item.MhCode, item.ItemCode, item.ReceivedQty).ExecuteNonQuery()
                        ' Adds the received quantity and creates the stock row when the HO has
                        ' none: an item with no row gets 4, and a row at 2 becomes 6. ON CONFLICT
                        ' needs a unique index on (mh_code, item_code).
                        NewCommand(con, "INSERT INTO ll_live_stock (mh_code, item_code, lln_stock) VALUES (@p0, @p1, @p2) ON CONFLICT (mh_code, item_code) DO UPDATE SET lln_stock = ll_live_stock.lln_stock + EXCLUDED.lln_stock",
                                   item.MhCode, item.ItemCode, item.ReceivedQty).ExecuteNonQuery()
                    Next
                    Return True
                End Function)
        End Function

        Public Function cancelAmendingItems(ByVal ianSlno As Integer) As Boolean
            Return InTransaction(
                Function(con)
                    ' The header is marked only while ian_cancel is 'N', so a cancel happens once:
                    ' an unknown or already cancelled ian_slno affects no row, and False rolls
                    ' everything back.
                    If NewCommand(con, "UPDATE ll_amendment SET ian_cancel = 'Y' WHERE ian_slno = @p0 AND ian_cancel = 'N'", ianSlno).ExecuteNonQuery() = 0 Then Return False
                    ' Damage entries are restocked before they are flagged below, because this
                    ' update reads only rows still at ldc_cancel = 'N'; in the other order nothing
                    ' would be returned. Consumed 3 from 10 goes back to 10.
                    NewCommand(con, "UPDATE ll_live_stock s SET lln_stock = s.lln_stock + d.ldn_dqty FROM ll_damage_entry d WHERE d.ian_slno = @p0 AND d.ldc_cancel = 'N' AND s.mh_code = d.mh_code AND s.item_code = d.item_code", ianSlno).ExecuteNonQuery()
                    NewCommand(con, "UPDATE ll_damage_entry SET ldc_cancel = 'Y' WHERE ian_slno = @p0", ianSlno).ExecuteNonQuery()
                    ' Received quantities are taken back off, so a generated item at 4 returns to
                    ' 0.
                    NewCommand(con, "UPDATE ll_live_stock s SET lln_stock = s.lln_stock - i.lri_rqty FROM ll_receipt_item i JOIN ll_receipt r ON r.lrn_slno = i.lrn_slno WHERE r.ian_slno = @p0 AND s.mh_code = i.mh_code AND s.item_code = i.item_code", ianSlno).ExecuteNonQuery()
                    NewCommand(con, "UPDATE ll_receipt SET lrn_cancel = 'Y' WHERE ian_slno = @p0", ianSlno).ExecuteNonQuery()
                    Return True
                End Function)
        End Function

        'The amendments not cancelled, dated fromDate to toDate inclusive.
        Public Function Getamendeddetails(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
            ' Quoted aliases keep upper-case column names, which PostgreSQL would otherwise fold
            ' to lower case; BETWEEN includes both end dates.
            Return GetTable("SELECT ian_slno AS ""IAN_SLNO"", to_char(ian_date, 'DD/MM/YYYY') AS ""IAN_DATE"", mh_code AS ""MH_CODE"", us_code AS ""US_CODE"" " &
                            "FROM ll_amendment WHERE ian_cancel = 'N' AND ian_date BETWEEN @p0::date AND @p1::date ORDER BY ian_slno", fromDate, toDate)
        End Function

        'The consumed items of an amendment.
        Public Function GetAmendmentItems(ByVal ianSlno As Integer) As DataTable
            ' The inner join leaves out damage rows whose item_code has no ll_item row; rows come
            ' in ldn_slno order.
            Return GetTable("SELECT d.ian_slno AS ""IAN_SLNO"", d.item_code AS ""ITEMCODE"", i.item_name AS ""ITEMNAME"", d.ldn_dqty AS ""LDN_DQTY"" " &
                            "FROM ll_damage_entry d JOIN ll_item i ON i.item_code = d.item_code WHERE d.ian_slno = @p0 ORDER BY d.ldn_slno", ianSlno)
        End Function

        'The generated items of an amendment, from its receipt.
        Public Function GetAmendmentItemsfromhd(ByVal ianSlno As Integer) As DataTable
            ' Receipt items are reached through the receipt header, since only ll_receipt carries
            ' ian_slno.
            Return GetTable("SELECT ri.item_code AS ""ITEMCODE"", i.item_name AS ""ITEMNAME"", ri.lri_rqty AS ""LRI_RQTY"" " &
                            "FROM ll_receipt r JOIN ll_receipt_item ri ON ri.lrn_slno = r.lrn_slno JOIN ll_item i ON i.item_code = ri.item_code WHERE r.ian_slno = @p0 ORDER BY ri.lri_slno", ianSlno)
        End Function

        'The items whose name holds the text, with their live stock at the HO.
        Public Function GetItemsWithStock(ByVal text As String, ByVal hoCode As String) As DataTable
            ' The HO condition sits in the join rather than in WHERE, so items with no stock row
            ' at that HO still appear, with 0. ILIKE matches case-insensitively, and % or _ in
            ' text act as wildcards.
            Return GetTable("SELECT i.item_code AS ""ITEMCODE"", i.item_name AS ""ITEMNAME"", COALESCE(s.lln_stock, 0) AS ""LLN_STOCK"" " &
                            "FROM ll_item i LEFT JOIN ll_live_stock s ON s.item_code = i.item_code AND s.mh_code = @p1 WHERE i.item_name ILIKE '%' || @p0 || '%' ORDER BY i.item_name", text, hoCode)
        End Function

    End Class

End Namespace
