' Stand-in for clsTANAKAN_SUB of the retail system: registers the store/JAN work rows (table
' TANAKAN of the stand-in database) of one program's company, store and terminal.
Option Strict On

Namespace clsTANAKAN_SUB

    Public Class mclsTANAKAN_SUB
        Public mintKAISYA, mintTENPO, mintTNMTNO As Integer

        ''' <summary>Replaces this company/store/terminal's rows with the table's distinct TENPO/JAN
        ''' pairs (kept in memory).</summary>
        Public Function fncTANAKAN_SK5997_SET(ByVal tbl As DataTable) As Boolean
            Dim tk As DataTable = StandIn.MateDB.Table("TANAKAN")
            For Each r As DataRow In tk.Select("KAISYA = " & mintKAISYA & " AND WTENPO = " & mintTENPO & " AND TNMTNO = " & mintTNMTNO)
                r.Delete()
            Next
            Dim seen As New HashSet(Of String)
            For Each r As DataRow In tbl.Rows
                If Not seen.Add(CStr(r("TENPO")) & "|" & CStr(r("JAN"))) Then Continue For
                Dim n As DataRow = tk.NewRow
                n("KAISYA") = mintKAISYA : n("WTENPO") = mintTENPO : n("TNMTNO") = mintTNMTNO
                n("TENPO") = r("TENPO") : n("JAN") = r("JAN")
                tk.Rows.Add(n)
            Next
            tk.AcceptChanges()
            Return True
        End Function
    End Class

End Namespace
