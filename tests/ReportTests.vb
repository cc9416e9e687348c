' The report jobs (F5 preview, F6 print, F7 PDF) and the report's own rules, over the demo data
' with 基準日付 2026/12/10 (its week is 2026/12/07-13).
Option Strict On
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports PrintRange = Frmプリント範囲.mFrmプリント範囲

Public Class ReportTests

    ''' <summary>
    ''' Instance field, so each test's LogText reads only the folder that this test's constructor
    ''' pointed the program's log at.
    ''' </summary>
    Private ReadOnly LogDir As String = Path.Combine(Kit.Dir, "log")
    ''' <summary>
    ''' The print test counts the .pdf files here before and after printing; it compares counts
    ''' rather than names, so files already in the folder don't matter.
    ''' </summary>
    Private ReadOnly PrintedDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary>
    ''' The folder is created before XmlLOG_PATH points at it, so the program's log file has
    ''' somewhere to go from the first job on.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(LogDir)
        SetSetting("XmlLOG_PATH", LogDir)
    End Sub

    Private Shared Function Screen() As PrintRange
        Return Open(Of PrintRange)()
    End Function

    ''' <summary>
    ''' Fixes 基準日付 at 2026/12/10 instead of the day's default, so the week is always 2026/12/07-13
    ''' and the demo movements of that week fill the report.
    ''' </summary>
    Private Shared Function Shown() As TestStep
        Return S("print-range screen", Function() gbln表示完了 AndAlso Screen() IsNot Nothing,
                 Sub() Screen().txt日付From.Text = "2026/12/10")
    End Function

    Private Shared Function Key(ByVal k As Keys) As TestStep
        Return S(k.ToString(), Function() True, Sub() Press(Screen(), k))
    End Function

    ''' <summary>
    ''' Nothing while no preview form is open; otherwise its first control, whose Text holds the
    ''' rendered report and whose ToolStrip holds the toolbar.
    ''' </summary>
    Private Shared Function Viewer() As Control
        Dim f As mFrmRptPrint = Open(Of mFrmRptPrint)()
        Return If(f Is Nothing, Nothing, f.Controls(0))
    End Function

    ''' <summary>Waits for the preview's text and keeps it.</summary>
    Private Shared Function Shows(ByVal got As Action(Of String)) As TestStep
        ' The action runs only once the viewer exists and its Text is non-empty, so got never
        ' receives a report that isn't there yet.
        Return S("preview", Function() Viewer() IsNot Nothing AndAlso Viewer().Text <> "", Sub() got(Viewer().Text))
    End Function

    Private Shared Function Tool(ByVal caption As String) As ToolStripItem
        ' Single needs exactly one ToolStrip on the viewer; a caption that isn't on it gives
        ' Nothing.
        Return Viewer().Controls.OfType(Of ToolStrip).Single().Items.Cast(Of ToolStripItem).SingleOrDefault(Function(i) i.Text = caption)
    End Function

    Private Shared Function CloseOnF1() As TestStep
        ' The key goes to the viewer, not the print-range screen, so it is the preview that
        ' closes.
        Return S("F1 on the preview", Function() True, Sub() Press(Viewer(), Keys.F1))
    End Function

    Private Shared Function Closed() As TestStep
        ' Waits until no preview form is left, so the next key reaches the print-range screen.
        Return S("preview closed", Function() Open(Of mFrmRptPrint)() Is Nothing, Sub() Return)
    End Function

    Private Shared Function Status(ByVal n As Integer) As TestStep
        ' The text is looked up when the step is built; the wait then needs the F-key panel's
        ' message to equal it exactly.
        Dim text As String = Msg(n)
        Return S("message " & n, Function() Screen().CntFP.mcntFPstrMsg = text, Sub() Return)
    End Function

    Private Function Printed() As Integer
        ' A missing folder counts as 0 files, so the first print in a fresh profile still counts
        ' as +1.
        Return If(Directory.Exists(PrintedDir), Directory.GetFiles(PrintedDir, "*.pdf").Length, 0)
    End Function

    Private Function LogText() As String
        ' All log files are joined in GetFiles order; only Contains checks follow, so the order
        ' doesn't matter.
        Return String.Join("", Directory.GetFiles(LogDir).Select(Function(f) File.ReadAllText(f)))
    End Function

    ' F5: the report shows the title, the week, and per item its number, name, price, maker,
    ' material and sales from the database; the toolbar has F1 終了 and F9 印刷; F1 closes it.
    Public Sub TestPreviewShowsReportAndF1Closes()
        Dim text As String = ""
        Run(Shown(), Key(Keys.F5), Shows(Sub(t) text = t),
            S("toolbar", Function() True,
              Sub()
                  Dim tools As List(Of String) = Viewer().Controls.OfType(Of ToolStrip).Single().Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToList()
                  ' The captions are read in toolbar order: F1 終了 must be the third item and F9 印刷
                  ' the last.
                  Equal(2, tools.IndexOf("F1 終了"), "F1 終了 place")
                  Equal(tools.Count - 1, tools.IndexOf("F9 印刷"), "F9 印刷 place")
              End Sub),
            CloseOnF1(), Closed(), Key(Keys.F1))
        Check(text.Contains("ベストランキング（企画）"), "title")
        Check(text.Contains("( 対象売上日 : 2026年12月07日 ～ 2026年12月13日 )"), "period line")
        ' Groups: 1 item number, 2 name, 3 price with commas, 4 maker, 5 material; a line such as
        ' "Ｎｏ.1  品番 A-1001  ベーシックTシャツ  上代 2,900  ブランド: ブランドＡ  素材 綿".
        Dim m As Match = Regex.Match(text, "Ｎｏ\.1 +品番 (\S+) +(\S+) +上代 ([\d,]+) +ブランド: +(\S+) +素材 (\S+)")
        Check(m.Success, "first item line")
        Dim ds As DataSet = Db()
        ' The item is found again by the printed number; (0) throws if the database has no such
        ' item.
        Dim item As DataRow = ds.Tables("HINBAN").Select("HINBAN = '" & m.Groups(1).Value & "'")(0)
        Equal(CStr(item("NM")), m.Groups(2).Value, "item name")
        Equal(Format(CDec(item("UKIN")), "#,##0"), m.Groups(3).Value, "price")
        Equal(CStr(ds.Tables("MAKER").Select("MAKER = " & CStr(item("MAKER")))(0)("NM")), m.Groups(4).Value, "maker")
        ' The material name comes from the KIKAK row of kind 2 whose KIKAKMEIS equals the item's
        ' KIKAKCD2.
        Equal(CStr(ds.Tables("KIKAK").Select("KIKAKCD = 2 AND KIKAKMEIS = " & CStr(item("KIKAKCD2")))(0)("NM")), m.Groups(5).Value, "material")
        Dim jans As String = String.Join(",", ds.Tables("SYOHN").Select("HINBAN = '" & m.Groups(1).Value & "'").Select(Function(r) CStr(r("JAN"))))
        ' Sales are the kind-11 movements of the week for any of the item's JANs, which are joined
        ' into the IN list.
        Dim sales As DataRow() = ds.Tables("IDOU").Select("KBN = 11 AND HIDUKE >= 20261207 AND HIDUKE <= 20261213 AND JAN IN (" & jans & ")")
        Dim amount As Decimal = sales.Sum(Function(r) CDec(r("KINGAKU")))
        Dim cost As Decimal = sales.Sum(Function(r) CDec(r("GENKA")))
        ' The margin is (amount - cost) / amount × 100, shown with "#0": amount 10000 and cost
        ' 5000 give "50%". [^=] stops the match at the row of = signs, so both figures come from
        ' the first item's page.
        Check(Regex.IsMatch(text, "Ｎｏ\.1 [^=]*?売上金額 +" & Format(amount, "#,##0") & "\s[^=]*?粗利率 +" & Format((amount - cost) / amount * 100, "#0") & "%"), "sales amount and margin of the first item")
        Dim seq As String = Regex.Match(text, "文書管理連番 : (\d+)").Groups(1).Value
        ' The log writes the number padded to 8 digits, so "12" in the preview is looked for as
        ' "00000012".
        Check(LogText().Contains("プレビュー ,文書管理連番 :" & seq.PadLeft(8, "0"c) & ",担当者 : 1"), "log line")
    End Sub

    ' F6 prints to the settings' printer (the PDF queue) between messages 24 and 25; with a printer
    ' that isn't installed it asks in the print dialog. F9 in the preview prints after the dialog.
    Public Sub TestPrintGoesToPdfQueue()
        Dim before As Integer = Printed()
        ' After the first F6 prints and shows message 25, the printer becomes "NOPRINTER", so the
        ' second F6 stops in the print dialog.
        Run(Shown(), Key(Keys.F6), Status(25),
            S("a printed file", Function() Printed() = before + 1, Sub() gstrIniプリンター = "NOPRINTER"),
            Key(Keys.F6),
            S("print dialog", Function() CommonDialogForm() IsNot Nothing,
              Sub()
                  Equal(Msg(24), Screen().CntFP.mcntFPstrMsg, "message while printing")
                  ' Cancelling ends that job with message 25 and no file; the later F9 in the
                  ' preview is confirmed with OK and must add the second file.
                  CType(CommonDialogForm().CancelButton, Button).PerformClick()
              End Sub),
            Closed(), Status(25), Key(Keys.F5), Shows(Sub(t) Return),
            S("F9 印刷", Function() True, Sub() Tool("F9 印刷").PerformClick()),
            S("print dialog", Function() CommonDialogForm() IsNot Nothing, Sub() CType(CommonDialogForm().AcceptButton, Button).PerformClick()),
            Closed(), S("a second printed file", Function() Printed() = before + 2, Sub() Return), Key(Keys.F1))
        Check(LogText().Contains("即印字 ,文書管理連番 :"), "log line")
    End Sub

    ' F7 asks for a file in the settings' PDF folder: cancelling shows message 22; a name writes
    ' the report there as a PDF and shows message 29.
    Public Sub TestPdfFile()
        Dim dir As String = Path.Combine(Kit.Dir, "pdf")
        Directory.CreateDirectory(dir)
        ' The PDF folder is set before F7, so SaveAs with a bare name writes report.pdf there.
        SetSetting("XmlPDF_PATH", dir)
        Run(Shown(), Key(Keys.F7), SaveAs(Nothing), Status(22), Key(Keys.F7), SaveAs("report.pdf"), Status(29), Key(Keys.F1))
        ' pdftotext with -layout writes the PDF's text to standard output ("-") with its spacing
        ' kept, so the same patterns as for the preview text apply.
        Dim psi As New ProcessStartInfo("pdftotext", "-layout """ & Path.Combine(dir, "report.pdf") & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim text As String = Process.Start(psi).StandardOutput.ReadToEnd()
        Check(text.Contains("ベストランキング（企画）") AndAlso text.Contains("( 対象売上日 : 2026年12月07日 ～ 2026年12月13日 )"), "title and period in the PDF")
        Check(Regex.IsMatch(text, "Ｎｏ\.1 +品番 \S+"), "an item in the PDF")
        Check(LogText().Contains("ＰＤＦ ,文書管理連番 :"), "log line")
    End Sub

    ' The conditions print in the order of their place on the screen; Ｎｏ. counts the items of
    ' each group from 1; the period line is the week, or the day with 日次; grouped by ブランド,
    ' each item shows its department.
    Public Sub TestReportRules()
        Dim week As String = "", day As String = "", brand As String = ""
        ' The radio buttons stay set between previews, so the third, by ブランド, is also 日次.
        Run(Shown(), Key(Keys.F5), Shows(Sub(t) week = t), CloseOnF1(), Closed(),
            S("日次", Function() True, Sub() Screen().rbn2_1.Checked = True),
            Key(Keys.F5), Shows(Sub(t) day = t), CloseOnF1(), Closed(),
            S("ブランド", Function() True, Sub() Screen().rbn3_2.Checked = True),
            Key(Keys.F5), Shows(Sub(t) brand = t), CloseOnF1(), Closed(), Key(Keys.F1))
        Dim names() As String = {"店舗コード", "アイテム", "ブランド", "シーズン", "基準年月", "基準日付", "表示数"}
        ' IndexOf takes the first place of each name; -1 for a missing one fails the All check.
        Dim places As Integer() = names.Select(Function(c) week.IndexOf(c)).ToArray()
        Check(places.All(Function(p) p >= 0) AndAlso places.SequenceEqual(places.OrderBy(Function(p) p)), "conditions in the order of their place")
        Dim group As String = "", n As Integer = 0, groups As Integer = 0, most As Integer = 0
        ' Pages are divided by rows of 40 = signs; a group that runs on across a page keeps
        ' counting, while a new group's first line resets n: 10-1 with Ｎｏ.1 and 2, then 20-1
        ' starting again at 1.
        For Each page As String In week.Split({New String("="c, 40)}, StringSplitOptions.None)
            Dim g As String = Regex.Match(page, "^アイテム:\s+(\d+-\d+)", RegexOptions.Multiline).Groups(1).Value
            For Each m As Match In Regex.Matches(page, "Ｎｏ\.(\d+)")
                If g <> group Then group = g : n = 0 : groups += 1
                n += 1
                most = Math.Max(most, n)
                Equal(n, CInt(m.Groups(1).Value), "Ｎｏ. in group " & g)
            Next
        Next
        ' Only at least two groups and a count past 1 prove that the Ｎｏ. restarts per group.
        Check(groups >= 2 AndAlso most >= 2, "two groups with several items")
        Check(week.Contains("( 対象売上日 : 2026年12月07日 ～ 2026年12月13日 )"), "week")
        Check(day.Contains("( 対象売上日 : 2026年12月10日 )"), "day")
        ' Grouped by ブランド, the department follows the price as "アイテム:" and its name.
        Dim dept As String = Regex.Match(brand, "Ｎｏ\.1 +品番 \S+ +\S+ +上代 [\d,]+\s+アイテム:\s+(\S+)").Groups(1).Value
        Check({"トップス", "ボトムス", "雑貨"}.Contains(dept), "department of an item by ブランド: " & dept)
    End Sub

End Class
