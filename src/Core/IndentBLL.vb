Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Damage entries of an outlet's stock.</summary>
    Public Class IndentBLL
        ''' <summary>The batches with stock, at that outlet, of the item whose code or alias is itemCode.</summary>
        Public Function GetBatchList(ByVal itemCode As String, ByVal outletCode As String) As DataTable
            ' Matches the code against either the item code or its alias, ignoring case, and keeps
            ' only batches at that outlet with quantity above zero. Rows are numbered 1, 2, ... by
            ' expiry date and then stock serial, so the batch that expires first is row 1. The
            ' expiry comes back as DD/MM/YYYY text, and BindBatch reads these column names.
            Return GetTable("SELECT row_number() OVER (ORDER BY s.itd_expdate, s.itc_slno) AS lblslno, s.batch," &
                " to_char(s.itd_expdate, 'DD/MM/YYYY') AS itd_expdate, s.itn_prate, s.itc_docno, i.mc_code, i.mcc_desc, i.it_code," &
                " i.itc_desc, s.itn_qty, s.itc_doctype, s.itc_slno, s.itc_breakable, s.itn_breakqty, s.itn_strip, s.itn_pack," &
                " s.itc_mrptype, s.itn_loose, s.itn_mrp, i.tx_code, s.itc_purtype" &
                " FROM item_stock s JOIN item i ON i.it_code = s.it_code" &
                " WHERE (upper(i.it_code) = upper(@p0) OR upper(i.it_alias) = upper(@p0)) AND s.ou_code = @p1 AND s.itn_qty > 0",
                itemCode, outletCode)
        End Function

        ''' <summary>The next damage number, six digits.</summary>
        Public Function GetDamageMedDM_No() As String
            ' Casts every dm_no to an integer, so each must hold digits only. The highest plus one
            ' is padded to six digits: a highest of 41 gives 000042, and an empty table gives
            ' 000001.
            Return CInt(GetTable("SELECT COALESCE(MAX(dm_no::int), 0) + 1 FROM damage_entry").Rows(0)(0)).ToString("000000")
        End Function

        ''' <summary>The signed-in outlet's entries that are not cancelled, dated fromDate to toDate, and only docNo where it is given.</summary>
        Public Function GetDamageMedicneHistory(ByVal fromDate As Date, ByVal toDate As Date, ByVal docNo As String) As DataTable
            ' The outlet comes from the session's IndentOutletCode, and BETWEEN includes both end
            ' dates. An empty docNo makes the number test true for every row, so the page passes
            ' an empty string to list all entries and a six-digit padded number to find one. The
            ' user join is a left join, so an entry whose user row is absent still appears, with
            ' an empty name.
            Return GetTable("SELECT row_number() OVER (ORDER BY d.dmc_slno) AS slno, d.dm_no, to_char(d.dmd_date, 'DD/MM/YYYY') AS dmd_date," &
                " u.usc_name, d.dmc_slno FROM damage_entry d LEFT JOIN users u ON u.us_code = d.us_code" &
                " WHERE d.ou_code = @p0 AND d.dmc_cancel = 0 AND d.dmd_date BETWEEN @p1::date AND @p2::date AND (@p3 = '' OR d.dm_no = @p3)",
                HttpContext.Current.Session("IndentOutletCode"), fromDate, toDate, docNo)
        End Function

        ''' <summary>Stores the entry and its lines and takes each line's quantity from its batch, in one transaction.</summary>
        Public Function SaveDamageMedicine(ByVal dto As DamageMedicineDto, ByVal dmNo As String, ByVal description As String, ByVal totalAmount As Double) As Boolean
            Dim _session = HttpContext.Current.Session
            Try
                ' Every command below runs on this connection, so it takes part in the open
                ' transaction. If anything throws before Commit, disposing the transaction rolls
                ' back the header, its lines and the stock changes together.
                Using _con = OpenConnection(), _tran = _con.BeginTransaction()
                    ' RETURNING hands back the database-generated key of the new header. That key
                    ' links each line and is kept in the session for printing.
                    Dim _dmcSlno As Integer = NewCommand(_con, "INSERT INTO damage_entry (dm_no, ou_code, us_code, dmd_date, dmc_description, totalamount)" &
                        " VALUES (@p0, @p1, @p2, CURRENT_DATE, @p3, @p4) RETURNING dmc_slno", dmNo, _session("IndentOutletCode"), _session("UserCode"), description, totalAmount).ExecuteScalar()
                    For Each _item As DamageMedicineItemList In dto.DamageMedicne
                        With _item
                            NewCommand(_con, "INSERT INTO damage_item (dmc_slno, itc_slno, it_code, batch, qty, qoh, qoh_loose, doctype, docno, breakable," &
                                " breakqty, mrptype, itn_mrp, itn_strip, itn_pack, mc_code, tx_code, amount)" &
                                " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17)", _dmcSlno, .ItcSlno, .Itcode, .ItcBatchNo, .PhyQty, .QOH, .QOHLoose, .Doctype, .Docno, .Breakable,
                                 .BreakQty, .MrpType, .ItnMrp, .ItnStrip, .ItnPack, .McCode, .TxCode, .ItAmount).ExecuteNonQuery()
                            ' Takes the line's quantity from its batch, found by stock serial: a
                            ' batch of 10 with a damaged quantity of 4 is left at 6.
                            NewCommand(_con, "UPDATE item_stock SET itn_qty = itn_qty - @p1 WHERE itc_slno = @p0", .ItcSlno, .PhyQty).ExecuteNonQuery()
                        End With
                    Next
                    _tran.Commit()
                    ' Set only after Commit, so the print step never reads the key of a
                    ' rolled-back entry.
                    _session("_dmcSlno") = _dmcSlno
                End Using
                Return True
            Catch ex As Exception
                ' Any failure, a database error included, is logged and reported as False rather
                ' than thrown.
                Call New GenFunction().AddToLogFile("Method : SaveDamageMedicine , Exception: " & ex.Message, ex)
                Return False
            End Try
        End Function

        ''' <summary>The entry's lines, with its description, total, date, number and outlet.</summary>
        Public Function GetDamageItemItemDetails(ByVal dmcSlno As Integer) As DataTable
            ' Returns one row per line of the entry, with the header's description, total, date,
            ' number and outlet name repeated on each row. slno and itemslno both count 1, 2, ...
            ' in line order, and cssd is always empty. The aliases match the fields the page
            ' reads. The joins are inner, so a line whose stock row, item or outlet is absent is
            ' left out.
            Return GetTable("SELECT row_number() OVER (ORDER BY m.dmi_slno) AS slno, row_number() OVER (ORDER BY m.dmi_slno) AS itemslno," &
                " m.dmi_slno AS dbserialno, m.it_code AS medcode, i.itc_desc AS item, m.batch, m.qoh, m.qoh_loose AS qohloose, s.itn_prate AS rate," &
                " m.qty AS issueqty, m.breakable, m.breakqty, m.itn_strip AS itnstrip, m.itn_pack AS itnpack, m.doctype, m.docno," &
                " m.itc_slno AS itcslno, m.mrptype, m.itn_mrp AS itnmrp, m.mc_code AS mccode, m.tx_code AS txcode, s.itc_purtype AS type," &
                " m.amount, i.it_alias AS itemalias, '' AS cssd, d.dmc_description, d.totalamount, to_char(d.dmd_date, 'DD/MM/YYYY') AS dmd_date," &
                " d.dm_no, o.ou_name FROM damage_entry d JOIN damage_item m ON m.dmc_slno = d.dmc_slno" &
                " JOIN item_stock s ON s.itc_slno = m.itc_slno JOIN item i ON i.it_code = m.it_code JOIN outlet o ON o.ou_code = d.ou_code" &
                " WHERE d.dmc_slno = @p0", dmcSlno)
        End Function

        ''' <summary>Cancels the entry and returns its quantities to stock.</summary>
        Public Function CancelDamageEntry(ByVal dmcSlno As Integer) As Boolean
            Using _con = OpenConnection(), _tran = _con.BeginTransaction()
                ' The dmc_cancel = 0 test lets only a live entry be cancelled. When no row
                ' changes, because the key is unknown or the entry is already cancelled, the
                ' method returns before the stock update and the uncommitted transaction is
                ' dropped, so stock is never returned twice.
                If NewCommand(_con, "UPDATE damage_entry SET dmc_cancel = 1 WHERE dmc_slno = @p0 AND dmc_cancel = 0", dmcSlno).ExecuteNonQuery() = 0 Then Return False
                ' Reverses the save: each line's quantity goes back to the batch it came from,
                ' matched on the stock serial.
                NewCommand(_con, "UPDATE item_stock s SET itn_qty = s.itn_qty + m.qty FROM damage_item m WHERE m.itc_slno = s.itc_slno AND m.dmc_slno = @p0", dmcSlno).ExecuteNonQuery()
                _tran.Commit()
            End Using
            Return True
        End Function
    End Class
End Namespace
