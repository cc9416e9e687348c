' Stand-in for Frm集計明細, the retail system's aggregation form: it groups and totals the
' movements (IDOU) of the stand-in database, with their products (SYOHN) and items (HINBAN), as
' the caller's parameters say, while a small progress window with a 中止 button is shown.
Option Strict On

Imports System.Data.OracleClient

Namespace Frm集計明細

    Public Class mFrm集計明細
        Inherits Form

        Public Structure 基本項目
            ' intGroup is the ordinal of the grouping key (0 counts); -1 = not grouped.
            Public intGroup As Integer
            Public lngFrom As Long
            Public lngTo As Long
            Public blnWhereFlag As Boolean
        End Structure
        Public Structure 取得項目
            Public blnGetFlag As Boolean
            Public intTotal41 As Integer
        End Structure
        Public Structure 明細項目
            Public blnGetFlag As Boolean
        End Structure
        Public Structure ソート項目
            Public intSort As Integer
        End Structure
        Public Structure ヒント項目
            Public strHinto As String
        End Structure
        Public Enum EParaMstKBN As Integer
            EParaMstKBN_品番 = 26
        End Enum

        Public gcnnMate As OracleConnection
        Public gPara基本(29) As 基本項目
        Public gPara取得(68) As 取得項目
        Public gPara明細(19) As 明細項目
        Public gParaヒント(8) As ヒント項目
        Public gintDataTableNo, gintBaraType, gintTanaDate As Integer
        Public gblnFrmDisp, gblnTanaJanFlag, gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable
        Public gstrHINBANFrom, gstrHINBANTo As String
        Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
        Public mudtHINBAN_SET() As String
        Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX, mintHINBAN_Free_MAX As Integer
        Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree, mblnHINBANFree As Boolean

        ' The columns the data holds (1 date, 3 store, 6 department, 7 supplier, 8 maker, 10 JAN,
        ' 26 item number, 27 colour, 28 size, 29 season) and the key column of each group.
        Private Shared ReadOnly mKnown() As Integer = {1, 3, 6, 7, 8, 10, 26, 27, 28, 29}
        Private Shared ReadOnly mGroupCol As New Dictionary(Of Integer, String) From {
            {3, "GTENPO"}, {6, "GBUMON"}, {8, "GMAKER"}, {10, "GSYOHN"}, {26, "GHINBAN"}, {27, "GCOLOR"}, {28, "GSIZE"}}

        Private ReadOnly mlbl As New Label With {.Text = "データ集計中です。", .Location = New Point(16, 16), .AutoSize = True}
        Private WithEvents mbtn中止 As New Button With {.Text = "中止", .Location = New Point(100, 48)}
        Private mblnStop As Boolean

        Private Class Acc
            Public Keys As New List(Of Object)
            Public UriKosu, UriKin, UriGen, SirKosu, Tot As Decimal
            Public Bumon, Maker, FirstSiire As Integer
            Public Hinban As String
        End Class

        Public Sub New()
            Text = "集計"
            ClientSize = New Size(280, 90)
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(mlbl)
            Controls.Add(mbtn中止)
            subPara_new()
        End Sub

        Public Sub subPara_new()
            ReDim gPara基本(29), gPara取得(68), gPara明細(19), gParaヒント(8)
            For i As Integer = 0 To gPara基本.Length - 1
                gPara基本(i).intGroup = -1
            Next
            gintDataTableNo = 0 : gintBaraType = 0 : gintTanaDate = 0
            gblnFrmDisp = False : gblnTanaJanFlag = False : gblnCancel = False
            gstrHINBANFrom = "" : gstrHINBANTo = ""
            mudtTENPO_SET = New Integer() {} : mudtBUMON_SET = New Integer() {} : mudtSIIRE_SET = New Integer() {}
            mudtMAKER_SET = New Integer() {} : mudtKISETU_SET = New Integer() {} : mudtHINBAN_SET = New String() {}
            mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0
            mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0 : mintHINBAN_Free_MAX = 0
            mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False
            mblnMakerFree = False : mblnKisetuFree = False : mblnHINBANFree = False
        End Sub

        ''' <summary>Runs the aggregation into gudtOutTable_1, in the progress window when
        ''' gblnFrmDisp. Throws on a condition or group the data can't answer.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            For n As Integer = 0 To gPara基本.Length - 1
                If gPara基本(n).blnWhereFlag AndAlso Array.IndexOf(mKnown, n) < 0 Then
                    Throw New NotSupportedException("集計明細: no column " & n & " to select on")
                End If
                If gPara基本(n).intGroup >= 0 AndAlso Not mGroupCol.ContainsKey(n) Then
                    Throw New NotSupportedException("集計明細: no column " & n & " to group by")
                End If
            Next
            If gPara取得(68).blnGetFlag AndAlso (gintBaraType <> 0 OrElse gPara基本(3).intGroup < 0 OrElse gPara基本(10).intGroup < 0) Then
                Throw New NotSupportedException("集計明細: 68 needs the store and JAN groups and gintBaraType 0")
            End If
            gblnCancel = False
            mblnStop = False
            If Not gblnFrmDisp Then
                Run()
                Return DialogResult.OK
            End If
            Return MyBase.ShowDialog()
        End Function

        ' Shown comes only the first time; the form is shown again for every query.
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then BeginInvoke(New MethodInvoker(Sub()
                                                              Refresh()
                                                              DialogResult = If(Run(), DialogResult.OK, DialogResult.Cancel)
                                                          End Sub))
        End Sub

        Private Sub mbtn中止_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtn中止.Click
            mblnStop = True
        End Sub

        ' The free list of column n, or Nothing when the column has none switched on.
        Private Function FreeList(ByVal n As Integer) As HashSet(Of String)
            Dim lst As IEnumerable = Nothing
            Dim intMax As Integer
            Select Case n
                Case 3 : If mblnTenpoFree Then lst = mudtTENPO_SET : intMax = mintTENPO_Free_MAX
                Case 6 : If mblnBumonFree Then lst = mudtBUMON_SET : intMax = mintBUMON_Free_MAX
                Case 7 : If mblnSiireFree Then lst = mudtSIIRE_SET : intMax = mintSIIRE_Free_MAX
                Case 8 : If mblnMakerFree Then lst = mudtMAKER_SET : intMax = mintMAKER_Free_MAX
                Case 29 : If mblnKisetuFree Then lst = mudtKISETU_SET : intMax = mintKISETU_Free_MAX
                Case 26 : If mblnHINBANFree Then lst = mudtHINBAN_SET : intMax = mintHINBAN_Free_MAX
            End Select
            If lst Is Nothing Then Return Nothing
            Dim hs As New HashSet(Of String)
            For Each o As Object In lst
                If hs.Count >= intMax Then Exit For
                hs.Add(CStr(o).Trim)
            Next
            Return hs
        End Function

        Private Function Keep(ByVal n As Integer, ByVal v As Object, ByVal lst As HashSet(Of String)) As Boolean
            If lst IsNot Nothing Then Return lst.Count = 0 OrElse lst.Contains(CStr(v))
            If n = 26 Then
                Return String.CompareOrdinal(CStr(v), If(gstrHINBANFrom, "").Trim) >= 0 AndAlso String.CompareOrdinal(CStr(v), If(gstrHINBANTo, "").Trim) <= 0
            End If
            Dim lng As Long = CLng(v)
            Return lng >= gPara基本(n).lngFrom AndAlso lng <= gPara基本(n).lngTo
        End Function

        ''' <summary>The aggregation itself; False when the operator stopped it.</summary>
        Private Function Run() As Boolean
            Dim cfg As clsCommDB.cls初期設定 = StandIn.MateDB.Settings
            Dim intKaisya As Integer = CInt(cfg.Xml会社)
            Dim strCo As String = "KAISYA = " & intKaisya

            Dim syohn As New Dictionary(Of Long, DataRow)
            For Each r As DataRow In StandIn.MateDB.Rows("SYOHN", strCo)
                syohn(CLng(r("JAN"))) = r
            Next
            Dim kisetu As New Dictionary(Of String, Integer)
            For Each r As DataRow In StandIn.MateDB.Rows("HINBAN", strCo)
                kisetu(CStr(r("MAKER")) & "|" & CStr(r("HINBAN")).Trim) = CInt(r("KISETU"))
            Next
            Dim tana As HashSet(Of String) = Nothing
            If gblnTanaJanFlag Then
                tana = New HashSet(Of String)
                For Each r As DataRow In StandIn.MateDB.Rows("TANAKAN", strCo & " AND WTENPO = " & CInt(cfg.Xml店舗) & " AND TNMTNO = " & CInt(cfg.Xml端末))
                    tana.Add(CStr(r("TENPO")) & "|" & CStr(r("JAN")))
                Next
            End If

            Dim conds As New List(Of Integer)
            Dim lists As New Dictionary(Of Integer, HashSet(Of String))
            For Each n As Integer In mKnown
                If gPara基本(n).blnWhereFlag Then conds.Add(n) : lists(n) = FreeList(n)
            Next
            Dim groups As New List(Of Integer)
            For n As Integer = 0 To gPara基本.Length - 1
                If gPara基本(n).intGroup >= 0 Then groups.Add(n)
            Next
            groups.Sort(Function(a, b) gPara基本(a).intGroup.CompareTo(gPara基本(b).intGroup))

            ' The kinds of movement asked for: sales (51), purchases (53), the signed kinds of the
            ' stock total (41); the store/JAN list (68) takes every kind.
            Dim kinds41 As New Dictionary(Of Integer, Integer)
            If gPara取得(41).blnGetFlag Then
                For n As Integer = 1 To 40
                    If gPara取得(n).blnGetFlag AndAlso gPara取得(n).intTotal41 <> 0 Then kinds41(n) = gPara取得(n).intTotal41
                Next
            End If
            Dim blnAll As Boolean = gPara取得(68).blnGetFlag

            Dim accs As New Dictionary(Of String, Acc)
            Dim v(29) As Object
            Dim intCnt As Integer
            For Each r As DataRow In StandIn.MateDB.Rows("IDOU", strCo)
                intCnt += 1
                If intCnt Mod 50 = 0 AndAlso gblnFrmDisp Then Application.DoEvents()
                If mblnStop Then Exit For
                Dim intKbn As Integer = CInt(r("KBN"))
                If Not (blnAll OrElse kinds41.ContainsKey(intKbn) _
                        OrElse (intKbn = 11 AndAlso gPara取得(51).blnGetFlag) OrElse (intKbn = 7 AndAlso gPara取得(53).blnGetFlag)) Then Continue For
                Dim lngJan As Long = CLng(r("JAN"))
                If tana IsNot Nothing AndAlso Not tana.Contains(CStr(r("TENPO")) & "|" & lngJan) Then Continue For
                Dim s As DataRow = Nothing
                syohn.TryGetValue(lngJan, s)
                v(1) = CLng(r("HIDUKE")) : v(3) = CLng(r("TENPO")) : v(10) = lngJan
                v(6) = If(s Is Nothing, 0L, CLng(s("BUMON"))) : v(7) = If(s Is Nothing, 0L, CLng(s("SIIRE")))
                v(8) = If(s Is Nothing, 0L, CLng(s("MAKER"))) : v(26) = If(s Is Nothing, "", CStr(s("HINBAN")).Trim)
                v(27) = If(s Is Nothing, 0L, CLng(s("COLOR"))) : v(28) = If(s Is Nothing, 0L, CLng(s("SIZE")))
                Dim intKisetu As Integer = 0
                kisetu.TryGetValue(CStr(v(8)) & "|" & CStr(v(26)), intKisetu)
                v(29) = CLng(intKisetu)
                Dim blnKeep As Boolean = True
                For Each n As Integer In conds
                    If Not Keep(n, v(n), lists(n)) Then blnKeep = False : Exit For
                Next
                If Not blnKeep Then Continue For

                Dim strKey As String = ""
                For Each n As Integer In groups
                    strKey &= CStr(v(n)) & "|"
                Next
                Dim a As Acc = Nothing
                If Not accs.TryGetValue(strKey, a) Then
                    a = New Acc With {.Bumon = CInt(v(6)), .Maker = CInt(v(8)), .Hinban = CStr(v(26))}
                    For Each n As Integer In groups
                        a.Keys.Add(v(n))
                    Next
                    accs(strKey) = a
                End If
                Dim decKosu As Decimal = CDec(r("KOSU"))
                If intKbn = 11 Then
                    a.UriKosu += decKosu : a.UriKin += CDec(r("KINGAKU")) : a.UriGen += CDec(r("GENKA"))
                ElseIf intKbn = 7 Then
                    a.SirKosu += decKosu
                    If a.FirstSiire = 0 OrElse CInt(v(1)) < a.FirstSiire Then a.FirstSiire = CInt(v(1))
                End If
                If kinds41.ContainsKey(intKbn) Then a.Tot += kinds41(intKbn) * decKosu
            Next
            If mblnStop Then
                gblnCancel = True
                gudtOutTable_1 = New DataTable
                Return False
            End If

            Dim tbl As New DataTable
            For Each n As Integer In groups
                tbl.Columns.Add(mGroupCol(n), If(n = 10, GetType(Long), If(n = 26, GetType(String), GetType(Integer))))
            Next
            Dim decCols As New List(Of String)
            If gPara取得(51).blnGetFlag Then decCols.AddRange({"URIALL_KOSU", "URIALL_URKEI", "URIALL_DKEI"})
            If gPara取得(53).blnGetFlag Then decCols.Add("SIRALL_KOSU")
            If gPara取得(41).blnGetFlag Then decCols.Add("TOT1_KOSU")
            For Each c As String In decCols
                tbl.Columns.Add(c, GetType(Decimal))
            Next
            If blnAll Then
                tbl.Columns.Add("TENPOJAN_HINBAN", GetType(String))
                For Each c As String In {"TENPOJAN_UKEI_S", "TENPOJAN_KOSU", "TENPOJAN_COUNT"}
                    tbl.Columns.Add(c, GetType(Integer))
                Next
            End If
            For Each a As Acc In accs.Values
                Dim row As DataRow = tbl.NewRow
                For i As Integer = 0 To groups.Count - 1
                    row(i) = a.Keys(i)
                Next
                Dim vals As New Dictionary(Of String, Object) From {
                    {"URIALL_KOSU", a.UriKosu}, {"URIALL_URKEI", a.UriKin}, {"URIALL_DKEI", a.UriGen},
                    {"SIRALL_KOSU", a.SirKosu}, {"TOT1_KOSU", a.Tot}, {"TENPOJAN_HINBAN", a.Hinban},
                    {"TENPOJAN_UKEI_S", a.FirstSiire}, {"TENPOJAN_KOSU", a.Bumon}, {"TENPOJAN_COUNT", a.Maker}}
                For i As Integer = groups.Count To tbl.Columns.Count - 1
                    row(i) = vals(tbl.Columns(i).ColumnName)
                Next
                tbl.Rows.Add(row)
            Next
            Dim lstSort As New List(Of String)
            For Each n As Integer In groups
                lstSort.Add(mGroupCol(n))
            Next
            tbl.DefaultView.Sort = String.Join(", ", lstSort)
            gudtOutTable_1 = tbl.DefaultView.ToTable()
            Return True
        End Function

    End Class

End Namespace
