' The F8 ＣＳＶ job over a small set of movements (the demo products, stores 1-4, the week
' starting Monday): the ranking and cut per group, the store list, and the slots per colour/size.
Option Strict On
Imports System.Text
Imports PrintRange = Frmプリント範囲.mFrmプリント範囲

Public Class AggregationTests

    ''' <summary>Replaces the movements: "store JAN(last 3 digits) yyyymmdd kind quantity amount".</summary>
    Private Shared Sub Movements(ByVal ParamArray lines() As String)
        Dim ds As DataSet = Db()
        Dim t As DataTable = ds.Tables("IDOU")
        t.Clear()
        For Each l As String In lines
            Dim f() As String = l.Split(" "c)
            Dim r As DataRow = t.NewRow
            r("KAISYA") = 1 : r("TENPO") = CInt(f(0)) : r("JAN") = 4900000000000L + CLng(f(1)) : r("HIDUKE") = CInt(f(2))
            r("KBN") = CInt(f(3)) : r("KOSU") = CDec(f(4)) : r("KINGAKU") = CDec(f(5)) : r("GENKA") = CDec(f(5)) / 2
            t.Rows.Add(r)
        Next
        SaveDb(ds)
    End Sub

    Private Shared Function Screen() As PrintRange
        Return Open(Of PrintRange)()
    End Function

    Private Shared Sub Radio(ByVal name As String)
        CType(Screen().GetType().GetField(name).GetValue(Screen()), RadioButton).Checked = True
    End Sub

    ''' <summary>Ticks exactly these stores, sets 基準日付 (2026/11/25), 週間, the order (rbn1_1 売上額,
    ''' rbn1_2 売上数), the unit (rbn3_1 アイテム, rbn3_2 ブランド) and 表示数, and presses F8.</summary>
    Private Shared Function F8(ByVal stores() As Integer, ByVal order As String, ByVal unit As String, ByVal max As Integer, Optional ByVal baseDate As String = "2026/11/25") As TestStep
        Return S("F8", Function() gbln表示完了 AndAlso Screen() IsNot Nothing,
                 Sub()
                     Dim lst As CheckedListBox = Find(Of CheckedListBox)(Screen(), "lst店舗")
                     For i As Integer = 0 To lst.Items.Count - 1
                         lst.SetItemChecked(i, stores.Contains(CInt(CStr(lst.Items(i)).Split(" "c)(0))))
                     Next
                     Screen().txt日付From.Text = baseDate
                     Radio("rbn2_2") : Radio(order) : Radio(unit)
                     Screen().txtレポートFrom.Text = CStr(max)
                     Screen().BeginInvoke(New MethodInvoker(Sub() Press(Screen(), Keys.F8)))
                 End Sub)
    End Function

    ''' <summary>Saves the CSV as name and, once written, hands over its item rows.</summary>
    Private Shared Function Csv(ByVal name As String, ByVal got As Action(Of List(Of String()))) As TestStep()
        Dim file As String = Path.Combine(Kit.Dir, name)
        Return {SaveAs(file),
                S("CSV written", Function() IO.File.Exists(file) AndAlso Screen().CntFP.mcntFPstrMsg = "",
                  Sub() got(IO.File.ReadAllLines(file, Encoding.GetEncoding("Shift_JIS")).Skip(2).Select(Function(l) l.Split(","c)).ToList()))}
    End Function

    Private Shared Function Quit() As TestStep
        Return S("F1", Function() True, Sub() Press(Screen(), Keys.F1))
    End Function

    Private Shared Function Items(ByVal rows As List(Of String())) As String
        Return String.Join(" ", rows.Select(Function(r) r(0) & ":" & r(2) & "=" & r(8) & "/" & r(9)))
    End Function

    ' F8 with the dialog cancelled shows message 21, with a letter in 表示数 message 17; a chosen
    ' file gets the title line and the 113 column headings, and its folder is kept in the
    ' settings after F1.
    Public Sub TestCsvFile()
        Movements("1 010 20261124 11 1 2900")
        Dim file As String = Path.Combine(Kit.Dir, "csv", "best.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim lines() As String = Nothing
        ' The messages the F-key panel's message line showed (the program clears it after F8).
        Dim shown As New List(Of String)
        Run(S("screen", Function() gbln表示完了 AndAlso Screen() IsNot Nothing,
              Sub() AddHandler Find(Of Label)(Screen().CntFP, "lblMsg").TextChanged, Sub(o, e) shown.Add(CType(o, Label).Text)),
            F8({1}, "rbn1_1", "rbn3_1", 3), SaveAs(Nothing),
            S("message 21", Function() shown.Contains(Msg(21)), Sub() Screen().txtレポートFrom.Text = "x"),
            S("F8", Function() True, Sub() Press(Screen(), Keys.F8)),
            S("message 17", Function() shown.Contains(Msg(17)), Sub() Screen().txtレポートFrom.Text = "3"),
            S("F8", Function() True, Sub() Screen().BeginInvoke(New MethodInvoker(Sub() Press(Screen(), Keys.F8)))),
            SaveAs(file),
            S("message 27", Function() shown.Contains(Msg(27)), Sub() lines = IO.File.ReadAllLines(file, Encoding.GetEncoding("Shift_JIS"))),
            Quit())
        Equal("品番別ﾍﾞｽﾄﾗﾝｷﾝｸﾞ(企画)(SK5103)", lines(0), "title line")
        Equal(113, lines(1).TrimEnd(","c).Split(","c).Length, "headings")
        Check(lines(1).StartsWith("部門,部門名称,品番,品番名称,メーカー,メーカー名称,上代,素材,実売数,実売額,粗利額,カラー,"), "heading names")
        Equal(Path.GetDirectoryName(file), Setting("XmlCSV_WRITE_PATHLast"), "folder in the settings")
    End Sub

    ' Per maker at most 表示数 items of the week, by amount or by quantity; sales outside the
    ' week don't count. The department name stands beside its code.
    Public Sub TestRankingAndCutPerGroup()
        Movements("1 010 20261124 11 1 10000", "1 100 20261125 11 3 9000", "1 220 20261129 11 2 19600",
                  "1 140 20261123 11 1 8900", "1 010 20261122 11 5 50000", "1 100 20261130 11 9 30000")
        Dim byAmount, byQuantity, dept As String
        Run({F8({1}, "rbn1_1", "rbn3_2", 2)}.Concat(Csv("amount.csv", Sub(r)
                                                                        byAmount = Items(r)
                                                                        dept = r(0)(4) & ":" & r(0)(5)
                                                                    End Sub)).
            Concat({F8({1}, "rbn1_2", "rbn3_2", 2)}).Concat(Csv("quantity.csv", Sub(r) byQuantity = Items(r))).
            Concat({Quit()}).ToArray())
        Equal("101:A-3001=2/19600 101:A-1001=1/10000 102:B-2001=1/8900", byAmount, "by 売上額")
        Equal("101:A-1002=3/9000 101:A-3001=2/19600 102:B-2001=1/8900", byQuantity, "by 売上数")
        Equal("20:ボトムス", dept, "department")
    End Sub

    ' The ticked stores limit the movements; none ticked takes every store; a store where nothing
    ' moved, or a week where nothing sold, gives message 15.
    Public Sub TestStoreList()
        Movements("1 010 20261124 11 1 2900", "2 010 20261125 11 2 5800", "3 020 20261126 11 4 11600")
        Dim one, all As String
        Run({F8({2}, "rbn1_1", "rbn3_1", 3)}.Concat(Csv("store2.csv", Sub(r) one = Items(r))).
            Concat({F8({}, "rbn1_1", "rbn3_1", 3)}).Concat(Csv("all.csv", Sub(r) all = Items(r))).
            Concat({F8({4}, "rbn1_1", "rbn3_1", 3), CloseMsgBox(), F8({1}, "rbn1_1", "rbn3_1", 3, "2026/12/09"), CloseMsgBox(), Quit()}).ToArray())
        Equal("10-1:A-1001=2/5800", one, "store 2")
        Equal("10-1:A-1001=7/20300", all, "no store ticked")
        Dim msg15 As String = Msg(15)
        Equal(msg15 & " " & msg15, String.Join(" ", Messages), "store 4, a week without sales")
    End Sub

    ' Per colour/size of the item at the ticked store: purchases up to the base date, the sales of
    ' the four weeks back from it, the stock over all movements; then the first purchase date and
    ' the days since it, which a JAN never purchased doesn't clear. Store 2's movements stay out.
    Public Sub TestWeekStockAndPurchaseSlots()
        Movements("1 010 20261101 1 10 0", "1 010 20261103 7 5 0", "1 010 20261104 11 1 2900",
                  "1 010 20261110 11 2 5800", "1 010 20261117 11 3 8700", "1 010 20261124 11 4 11600",
                  "1 010 20261120 8 2 0", "1 010 20261130 7 6 0", "1 010 20261201 11 1 2900",
                  "1 020 20261105 7 2 0", "1 020 20261129 11 1 2900", "1 030 20261125 11 1 2900",
                  "2 010 20261102 7 9 0", "2 010 20261124 11 7 20300")
        Dim row As String() = Nothing
        Run({F8({1}, "rbn1_1", "rbn3_1", 3)}.Concat(Csv("slots.csv", Sub(r) row = r.Single())).Concat({Quit()}).ToArray())
        Equal("10-1,トップス-Tシャツ,A-1001,ベーシックTシャツ,101,ブランドＡ,2900,綿,6,17400,50", String.Join(",", row.Take(11)), "item")
        Equal("1,ホワイト,1,S,5,1,2,3,4,12", String.Join(",", row.Skip(11).Take(10)), "slot 1")
        Equal("1,ホワイト,2,M,2,0,0,0,1,1", String.Join(",", row.Skip(21).Take(10)), "slot 2")
        Equal("1,ホワイト,3,L,0,0,0,0,1,-1", String.Join(",", row.Skip(31).Take(10)), "slot 3")
        Equal("0,,0,,0,0,0,0,0,0", String.Join(",", row.Skip(41).Take(10)), "slot 4")
        Equal("20261103,23", row(111) & "," & row(112), "first purchase, days")
    End Sub

End Class
