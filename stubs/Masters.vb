' Stand-ins for the master classes of the retail system (clsTENPO, clsBUMON, clsSYSTM,
' clsTANTO, clsMAKER, clsSNAME, clsHINBAN, clsKIKAK, frmMASTER_GET): each reads
' its table of the stand-in database (StandIn.MateDB).
Option Strict On

Imports System.Data.OracleClient

Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace frmMASTER_GET
    Public Class mfrmMASTER_GET
        Public mcnnMate As OracleConnection
    End Class
End Namespace

Namespace StandIn
    Friend Module Master
        ''' <summary>Adds CD/NM rows to a table from the stand-in database.</summary>
        Friend Sub FillCdNm(ByVal tbl As DataTable, ByVal strTable As String, ByVal strCd As String, ByVal strFilter As String)
            For Each row As DataRow In MateDB.Rows(strTable, strFilter)
                Dim drw As DataRow = tbl.NewRow
                drw("CD") = row(strCd)
                drw("NM") = row("NM")
                tbl.Rows.Add(drw)
            Next
        End Sub
    End Module
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer

        Public Sub fncSQL_DataTable_Index_Get(ByVal tbl As DataTable)
            StandIn.Master.FillCdNm(tbl, "BUMON", "BUMON", "KAISYA = " & mintKaisya)
        End Sub
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer

        Public Sub fncSQL_DataTable_Index_Get(ByVal tbl As DataTable)
            StandIn.Master.FillCdNm(tbl, "MAKER", "MAKER", "KAISYA = " & mintKaisya)
        End Sub
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        ''' <summary>The kind of name: 8 colours, 6 sizes, 3 seasons.</summary>
        Public mintMain As Integer

        Public Sub fncSNAME_DataTable_Get_NM(ByVal tbl As DataTable)
            StandIn.Master.FillCdNm(tbl, "SNAME", "CD", "KAISYA = " & mintKaisya & " AND MAIN = " & mintMain)
        End Sub
    End Class
End Namespace

Namespace clsKIKAK
    Public Class mclsKIKAK
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer

        Public Sub fncSQL_DataTable_Index_Get(ByVal tbl As DataTable)
            For Each row As DataRow In StandIn.MateDB.Rows("KIKAK", "KAISYA = " & mintKAISYA)
                tbl.Rows.Add(row("BUMON"), row("KIKAKCD"), row("KIKAKMEIS"), row("NM"))
            Next
        End Sub
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Public Structure SYSTM
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM = New SYSTM(0) {}
        End Sub

        Public Sub fncシステム_get()
            Dim rows() As DataRow = StandIn.MateDB.Rows("SYSTM", "KAISYA = " & mudtSYSTM(0).mintKAISYA)
            If rows.Length = 0 Then Exit Sub
            mudtSYSTM(0).mintHAJIME = CInt(rows(0)("HAJIME"))
            mudtSYSTM(0).mintSIME = CInt(rows(0)("SIME"))
        End Sub
    End Class
End Namespace

Namespace clsHINBAN
    Public Class mclsHINBAN
        Public Structure HINBAN
            Public mstrHINBAN_Nm As String
            Public mdecUKIN As Decimal
            Public mintKIKAKCD1 As Integer
            Public mintKIKAKCD2 As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintMAKER As Integer
        Public mstrHINBAN As String = ""
        Public mudtHINBAN(0) As HINBAN

        Public Sub sub品番_Clear_All()
            mintKAISYA = 0
            mintMAKER = 0
            mstrHINBAN = ""
            mudtHINBAN = New HINBAN(0) {}
            mudtHINBAN(0).mstrHINBAN_Nm = ""
        End Sub

        ''' <summary>Reads the item of mintKAISYA/mintMAKER/mstrHINBAN into mudtHINBAN(0).</summary>
        Public Sub Fnc品番_Get()
            Dim strHinban As String = mstrHINBAN.Trim
            For Each row As DataRow In StandIn.MateDB.Rows("HINBAN", "KAISYA = " & mintKAISYA & " AND MAKER = " & mintMAKER)
                If CStr(row("HINBAN")).Trim = strHinban Then
                    mudtHINBAN(0).mstrHINBAN_Nm = CStr(row("NM"))
                    mudtHINBAN(0).mdecUKIN = CDec(row("UKIN"))
                    mudtHINBAN(0).mintKIKAKCD1 = CInt(row("KIKAKCD1"))
                    mudtHINBAN(0).mintKIKAKCD2 = CInt(row("KIKAKCD2"))
                    Exit Sub
                End If
            Next
        End Sub
    End Class
End Namespace
