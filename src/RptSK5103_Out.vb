Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports NnsTextBox.cls共通定数
Imports clsCommDB.cls共通定数
Imports DataDynamics.ActiveReports.Export.Pdf
Imports clsSNAME.cls共通定数
Imports clsSNAME.clsSNAME
Imports SK5103.ModSK5103_Main

''' <summary>
''' Best ranking report for planned items. There is one detail record per row of gdtbMain, fed by
''' hand in FetchData from module-level data rather than a bound data source.
''' </summary>
Public Class RptSK5103_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbMain row to print. It starts at 0 and advances once per FetchData
    ''' call.
    ''' </summary>
    Private mintI As Integer = 0
    Private i As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' This is captured once, when the report object is built, so gdtbMain must be fully loaded
    ''' before the report is created. Rows added later are never printed. With zero rows, the first
    ''' FetchData call ends the report with no detail.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    Private mintSeq As Integer

    Private mintTenpo As Integer
    Private mintInitFlag As Integer

    Private mintBumon As Integer

    Private mintBumon_M As Integer
    Private mintBumon_S As Integer
    Private mintSub As Integer
    ''' <summary>
    ''' SUB of the previously formatted record, compared in Detail_Format to restart the No. count.
    ''' </summary>
    Private mintBakSub As Integer = 0
    Private mintBakMaker As Integer = 0
    Private mintMaker As Integer
    ''' <summary>
    ''' Stream of the picture shown last, closed when the next record's picture is looked up.
    ''' </summary>
    Private mfstrImage As IO.FileStream

    ''' <summary>
    ''' Running No. within the current SUB group, shown as Ｎｏ.n on each item.
    ''' </summary>
    Private mintCO As Integer = 1

    Private Row_M As System.Data.DataRow

    ''' <summary>
    ''' Runs once before the first FetchData call. It sets the header captions, the search condition
    ''' labels and the report-level field values.
    ''' </summary>
    Private Sub RptSK5103_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        Dim Title As String

        Dim Brand As String

        ' Title is taken from the C_部門 entry and Brand from the C_メーカー entry of the print range
        ' form's item table. Replace removes every "*" in a name, so a name written as "部門*"
        ' prints as "部門". The form's item data must already be filled when the report starts
        ' running, because nothing here checks for an empty name.
        Title = Replace(gFrmプリント範囲.gudt項目Data(C_部門).mstrName, "*", "")
        Brand = Replace(gFrmプリント範囲.gudt項目Data(C_メーカー).mstrName, "*", "")
        '部門マスター選択時と仕入先マスター選択時

        If gintRbn3_Type = 1 Then
            ' When gintRbn3_Type is 1, item 6's name heads the group and item 8's name labels the
            ' detail column; any other type swaps them. Both names have "*" removed.
            lblHBUMON.Text = Title
            ' lblブランド is a Detail control (index 81 in InitializeReport) while lblHBUMON sits in
            ' the page header. The caption chosen here is therefore repeated on every detail
            ' record, and the heading appears once per page.
            lblブランド.Text = Brand
        Else
            lblHBUMON.Text = Brand
            lblブランド.Text = Title
        End If
        ' When gintIniTotalPage is 1, the page number and its separator are hidden and lblPage
        ' moves to 9.66 layout units. Only txtTotalPage stays, with its summary running over the
        ' whole report.
        If gintIniTotalPage = 1 Then
            lblPage.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            lblPagekara.Visible = False
        End If
        ' The search condition labels lbl1 to lbl10 and the radio labels lbl11 to lbl13 are filled
        ' only here, once, before the first FetchData call. No later event in this class writes
        ' them, so every page shows the same conditions.
        sub検索条件設定処理()

        ' Fields must exist before their values are set below. TITLE, PGMID, VER, SEQ and HDATE
        ' are set once for the whole run, BUMONCD is rewritten per record in FetchData, and
        ' BUMONNM and MAKERCD are not assigned here.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("HDATE")
        Fields.Add("TITLE")
        Fields.Add("BUMONCD")
        Fields.Add("BUMONNM")
        Fields.Add("MAKERCD")

        i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' TITLE is fixed text in code. Unlike the captions above, it does not change with
        ' gintRbn3_Type or any other setting.
        Fields("TITLE").Value = "ベストランキング（企画）"
        Select Case gintRbn2_Type
            Case 1
                ' Type 1 prints a single sales day; every other type prints a range. The pattern
                ' splits an 8-digit yyyymmdd integer into yyyy年mm月dd日.
                txtSubTitle.Text = "( 対象売上日 : " & Format(gintTS_Date, "0000年00月00日") & " )"
            ' Case Else covers every value other than 1, including 0 or an unset type, so those
            ' all print the two-date range from gintTS_Date to gintTE_Date. Both dates go through
            ' the same yyyymmdd pattern.
            Case Else
                txtSubTitle.Text = "( 対象売上日 : " & Format(gintTS_Date, "0000年00月00日") & " ～ " & Format(gintTE_Date, "0000年00月00日") & " )"
        End Select
        ' Program ID and version are copied from module globals once per run. Changing those
        ' globals after DataInitialize has no effect on this report's fields.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' "#######0" prints the sequence as plain digits with no separators and at least one
        ' digit.
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once here, so every page shows the moment DataInitialize ran, not the moment
        ' each page was drawn. In this pattern MM is the month and mm the minutes, so the case of
        ' each letter matters.
        Fields("HDATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' Sets the progress bar maximum; FetchData advances index 1 once per row.
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub

    ''' <summary>
    ''' Each call copies one gdtbMain row into Detail controls and the BUMONCD field, and Detail
    ''' prints what this call last wrote. Detail_Format then runs for the same record and reads the
    ''' class fields set here. No step is wrapped in a handler, so an exception from any conversion
    ''' or lookup below ends the whole report run.
    ''' </summary>
    Private Sub RptSK5103_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ''eArgs.EOF
        ''trueになると抜ける
        ''無限ループのように動く

        Dim intSi As Integer = 0

        ' ActiveReports keeps raising FetchData until EOF is set. Each call prints row mintI and
        ' then advances it by one, so rows 0 to mintDetailMax - 1 are each printed once, in table
        ' order.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        '初期編集

        For intSi = 1 To 10
            ' Only the first COUNT period slots are refilled below, so all ten slots are blanked
            ' first. Without this, a record with fewer slots would still show the previous
            ' record's numbers. The names are built as lblSKosu1 to lblSKosu10 but lblZAI01 to
            ' lblZAI10 (two digits for ZAI only), so renaming any of these controls in the layout
            ' breaks the lookup.
            CType(Detail.Controls.Item("lblSKosu" & Format(intSi, "0")), DataDynamics.ActiveReports.Label).Text = ""
            CType(Detail.Controls.Item("lbl4Kosu" & Format(intSi, "0")), DataDynamics.ActiveReports.Label).Text = ""
            CType(Detail.Controls.Item("lbl3Kosu" & Format(intSi, "0")), DataDynamics.ActiveReports.Label).Text = ""
            CType(Detail.Controls.Item("lbl2Kosu" & Format(intSi, "0")), DataDynamics.ActiveReports.Label).Text = ""
            CType(Detail.Controls.Item("lbl1Kosu" & Format(intSi, "0")), DataDynamics.ActiveReports.Label).Text = ""
            CType(Detail.Controls.Item("lblZAI" & Format(intSi, "00")), DataDynamics.ActiveReports.Label).Text = ""
        Next

        'データのセット
        Dim i行数 As Integer

        '商品画像取得
        With gdtbMain.Rows(mintI)
            ' With Option Strict off, MAKER is converted implicitly to Integer and HINBAN to
            ' String when they are passed. A DBNull in either column throws here, before any other
            ' control of this record is written. The picture is looked up first, so the previous
            ' record's file stream is closed before this record's other lookups run.
            Call subImage_get(.Item("MAKER"), .Item("HINBAN"))

            ' SUB drives the No. restart in Detail_Format. When gintRbn3_Type is not 1, it also
            ' drives the group code and maker name in the header.
            mintSub = .Item("SUB")
            ' This is rewritten per record so the field follows the current row's SUB; for
            ' example, 7 gives "7".
            Fields("BUMONCD").Value = Format(mintSub, "#0")

            ' BUMON_M and BUMON_S are kept in fields rather than locals because Detail_Format,
            ' which runs after this method, builds the page header code and names from them.
            mintBumon_M = .Item("BUMON_M")
            mintBumon_S = .Item("BUMON_S")

            ' lblHINBAN is written here, and Detail_Format later reads its text back to build the
            ' bookmark. That makes this assignment part of the bookmark path as well as the
            ' printed item number.
            lblHINBAN.Text = .Item("HINBAN")
            Call SubHINBAN_Get(.Item("MAKER"), .Item("HINBAN"))
            ' These reads take slot 0 of gobjHinban after SubHINBAN_Get for this row's MAKER and
            ' HINBAN. They must stay after that call.
            lblName.Text = gobjHinban.mudtHINBAN(0).mstrHINBAN_Nm
            ' "#,##0" groups thousands and rounds away any fraction. For example, a price of
            ' 12345.6 prints as 12,346, and 0 prints as 0 rather than blank.
            lblUkin.Text = Format(gobjHinban.mudtHINBAN(0).mdecUKIN, "#,##0")
            ' The line label mirrors the page header. When gintRbn3_Type is 1, it shows the maker
            ' name; otherwise, it shows the department name.
            If gintRbn3_Type = 1 Then
                lblMaker.Text = fncmaker_Nm_Get(.Item("MAKER"))
            Else
                ' In this branch, the department name is resolved from the row's BUMON column
                ' together with BUMON_S. Detail_Format instead uses BUMON_M for the page header
                ' name, so the two labels can draw on different columns.
                lblMaker.Text = fncBumon_Nm_Get(.Item("BUMON"), mintBumon_S)
            End If


            ' lblSOZAI is filled by fncKIKAK_Nm_Get with this row's BUMON, the literal 2 and
            ' mintKIKAKCD2 from slot 0 of gobjHinban. Like the name and price above, it depends on
            ' SubHINBAN_Get having run for this row first.
            lblSOZAI.Text = fncKIKAK_Nm_Get(.Item("BUMON"), 2, gobjHinban.mudtHINBAN(0).mintKIKAKCD2)


            ' COLOR1 to COLOR10 map one to one onto lblCOL01 to lblCOL10, with two-digit label
            ' suffixes against one-digit column suffixes. Unlike the quantity slots below, every
            ' colour position is filled regardless of COUNT. All ten columns must therefore exist
            ' in gdtbMain, or DataRow.Item throws ArgumentException.
            lblCOL01.Text = fncColor_Nm_Get(.Item("COLOR1"))
            lblCOL02.Text = fncColor_Nm_Get(.Item("COLOR2"))
            lblCOL03.Text = fncColor_Nm_Get(.Item("COLOR3"))
            lblCOL04.Text = fncColor_Nm_Get(.Item("COLOR4"))
            lblCOL05.Text = fncColor_Nm_Get(.Item("COLOR5"))
            lblCOL06.Text = fncColor_Nm_Get(.Item("COLOR6"))
            lblCOL07.Text = fncColor_Nm_Get(.Item("COLOR7"))
            lblCOL08.Text = fncColor_Nm_Get(.Item("COLOR8"))
            lblCOL09.Text = fncColor_Nm_Get(.Item("COLOR9"))
            lblCOL10.Text = fncColor_Nm_Get(.Item("COLOR10"))

            ' SIZE1 to SIZE10 map onto lblSIZ01 to lblSIZ10 through fncSize_Nm_Get in the same way
            ' as the colours. All ten positions are written on every record whatever COUNT holds.
            lblSIZ01.Text = fncSize_Nm_Get(.Item("SIZE1"))
            lblSIZ02.Text = fncSize_Nm_Get(.Item("SIZE2"))
            lblSIZ03.Text = fncSize_Nm_Get(.Item("SIZE3"))
            lblSIZ04.Text = fncSize_Nm_Get(.Item("SIZE4"))
            lblSIZ05.Text = fncSize_Nm_Get(.Item("SIZE5"))
            lblSIZ06.Text = fncSize_Nm_Get(.Item("SIZE6"))
            lblSIZ07.Text = fncSize_Nm_Get(.Item("SIZE7"))
            lblSIZ08.Text = fncSize_Nm_Get(.Item("SIZE8"))
            lblSIZ09.Text = fncSize_Nm_Get(.Item("SIZE9"))
            lblSIZ10.Text = fncSize_Nm_Get(.Item("SIZE10"))

            ' COUNT is assigned to an Integer by implicit conversion. A DBNull COUNT throws here,
            ' while a fractional value is rounded to the nearest integer by the conversion.
            i行数 = .Item("COUNT")
            ' COUNT sets how many period slots carry data. Slot numbers past 10 have no labels and
            ' fall through the Select. A COUNT of 0 or less fills none, leaving the slots blank
            ' from the clearing above.
            For intSi = 1 To i行数

                ' Each slot n writes six columns with suffix n: SKOSUn, 4KOSUn, 3KOSUn, 2KOSUn and
                ' 1KOSUn into the matching Kosu labels, and ZKOSUn into lblZAIn. For example,
                ' COUNT 3 fills slots 1 to 3 and leaves slots 4 to 10 as blanked by the clearing
                ' loop.
                Select Case intSi
                    Case 1
                        ' Every slot column read here must be non-null, because CDec fails on
                        ' DBNull. "#0" prints a whole number with no separators and rounds any
                        ' fraction.
                        lblSKosu1.Text = Format(CDec(.Item("SKOSU1")), "#0")
                        lbl4Kosu1.Text = Format(CDec(.Item("4KOSU1")), "#0")
                        lbl3Kosu1.Text = Format(CDec(.Item("3KOSU1")), "#0")
                        lbl2Kosu1.Text = Format(CDec(.Item("2KOSU1")), "#0")
                        lbl1Kosu1.Text = Format(CDec(.Item("1KOSU1")), "#0")
                        lblZAI01.Text = Format(CDec(.Item("ZKOSU1")), "#0")
                    ' Slots 2 to 10 repeat slot 1 with their own suffix. A slot's columns are read
                    ' only when intSi reaches it, so gdtbMain needs the columns of a slot whenever
                    ' any row's COUNT reaches that slot. A missing column makes DataRow.Item throw
                    ' ArgumentException.
                    Case 2
                        lblSKosu2.Text = Format(CDec(.Item("SKOSU2")), "#0")
                        lbl4Kosu2.Text = Format(CDec(.Item("4KOSU2")), "#0")
                        lbl3Kosu2.Text = Format(CDec(.Item("3KOSU2")), "#0")
                        lbl2Kosu2.Text = Format(CDec(.Item("2KOSU2")), "#0")
                        lbl1Kosu2.Text = Format(CDec(.Item("1KOSU2")), "#0")
                        lblZAI02.Text = Format(CDec(.Item("ZKOSU2")), "#0")
                    Case 3
                        lblSKosu3.Text = Format(CDec(.Item("SKOSU3")), "#0")
                        lbl4Kosu3.Text = Format(CDec(.Item("4KOSU3")), "#0")
                        lbl3Kosu3.Text = Format(CDec(.Item("3KOSU3")), "#0")
                        lbl2Kosu3.Text = Format(CDec(.Item("2KOSU3")), "#0")
                        lbl1Kosu3.Text = Format(CDec(.Item("1KOSU3")), "#0")
                        lblZAI03.Text = Format(CDec(.Item("ZKOSU3")), "#0")
                    Case 4
                        lblSKosu4.Text = Format(CDec(.Item("SKOSU4")), "#0")
                        lbl4Kosu4.Text = Format(CDec(.Item("4KOSU4")), "#0")
                        lbl3Kosu4.Text = Format(CDec(.Item("3KOSU4")), "#0")
                        lbl2Kosu4.Text = Format(CDec(.Item("2KOSU4")), "#0")
                        lbl1Kosu4.Text = Format(CDec(.Item("1KOSU4")), "#0")
                        lblZAI04.Text = Format(CDec(.Item("ZKOSU4")), "#0")
                    Case 5
                        lblSKosu5.Text = Format(CDec(.Item("SKOSU5")), "#0")
                        lbl4Kosu5.Text = Format(CDec(.Item("4KOSU5")), "#0")
                        lbl3Kosu5.Text = Format(CDec(.Item("3KOSU5")), "#0")
                        lbl2Kosu5.Text = Format(CDec(.Item("2KOSU5")), "#0")
                        lbl1Kosu5.Text = Format(CDec(.Item("1KOSU5")), "#0")
                        lblZAI05.Text = Format(CDec(.Item("ZKOSU5")), "#0")
                    Case 6
                        lblSKosu6.Text = Format(CDec(.Item("SKOSU6")), "#0")
                        lbl4Kosu6.Text = Format(CDec(.Item("4KOSU6")), "#0")
                        lbl3Kosu6.Text = Format(CDec(.Item("3KOSU6")), "#0")
                        lbl2Kosu6.Text = Format(CDec(.Item("2KOSU6")), "#0")
                        lbl1Kosu6.Text = Format(CDec(.Item("1KOSU6")), "#0")
                        lblZAI06.Text = Format(CDec(.Item("ZKOSU6")), "#0")
                    Case 7
                        lblSKosu7.Text = Format(CDec(.Item("SKOSU7")), "#0")
                        lbl4Kosu7.Text = Format(CDec(.Item("4KOSU7")), "#0")
                        lbl3Kosu7.Text = Format(CDec(.Item("3KOSU7")), "#0")
                        lbl2Kosu7.Text = Format(CDec(.Item("2KOSU7")), "#0")
                        lbl1Kosu7.Text = Format(CDec(.Item("1KOSU7")), "#0")
                        lblZAI07.Text = Format(CDec(.Item("ZKOSU7")), "#0")
                    Case 8
                        lblSKosu8.Text = Format(CDec(.Item("SKOSU8")), "#0")
                        lbl4Kosu8.Text = Format(CDec(.Item("4KOSU8")), "#0")
                        lbl3Kosu8.Text = Format(CDec(.Item("3KOSU8")), "#0")
                        lbl2Kosu8.Text = Format(CDec(.Item("2KOSU8")), "#0")
                        lbl1Kosu8.Text = Format(CDec(.Item("1KOSU8")), "#0")
                        lblZAI08.Text = Format(CDec(.Item("ZKOSU8")), "#0")
                    Case 9
                        lblSKosu9.Text = Format(CDec(.Item("SKOSU9")), "#0")
                        lbl4Kosu9.Text = Format(CDec(.Item("4KOSU9")), "#0")
                        lbl3Kosu9.Text = Format(CDec(.Item("3KOSU9")), "#0")
                        lbl2Kosu9.Text = Format(CDec(.Item("2KOSU9")), "#0")
                        lbl1Kosu9.Text = Format(CDec(.Item("1KOSU9")), "#0")
                        lblZAI09.Text = Format(CDec(.Item("ZKOSU9")), "#0")
                    Case 10
                        lblSKosu10.Text = Format(CDec(.Item("SKOSU10")), "#0")
                        lbl4Kosu10.Text = Format(CDec(.Item("4KOSU10")), "#0")
                        lbl3Kosu10.Text = Format(CDec(.Item("3KOSU10")), "#0")
                        lbl2Kosu10.Text = Format(CDec(.Item("2KOSU10")), "#0")
                        lbl1Kosu10.Text = Format(CDec(.Item("1KOSU10")), "#0")
                        lblZAI10.Text = Format(CDec(.Item("ZKOSU10")), "#0")
                End Select

            Next
            ' Totals are printed for every record, independent of COUNT.
            lblSKosuT.Text = Format(CDec(.Item("SKOSU")), "#0")
            ' Each total is converted with CDec before formatting. Numeric text such as "12" is
            ' accepted, while DBNull or non-numeric text throws and stops the report.
            lbl4KosuT.Text = Format(CDec(.Item("4KOSU")), "#0")
            lbl3KosuT.Text = Format(CDec(.Item("3KOSU")), "#0")
            lbl2KosuT.Text = Format(CDec(.Item("2KOSU")), "#0")
            lbl1KosuT.Text = Format(CDec(.Item("1KOSU")), "#0")

            ' The stock total ZKOSU goes to lblTZAI, matching the per-slot ZKOSUn columns that
            ' fill lblZAI01 to lblZAI10.
            lblTZAI.Text = Format(CDec(.Item("ZKOSU")), "#0")

            '回
            If CInt(.Item("SSDATE")) = 0 Then
                lblKOSU.Text = ""
            Else
                ' Days on sale, counting both ends. SSDATE and gintInS_Date are 8-digit yyyymmdd
                ' integers, formatted as yyyy/mm/dd text so CDate can parse them. A start day
                ' equal to gintInS_Date gives 1, and the day before gives 2. Any nonzero SSDATE
                ' must be a real calendar date or CDate throws.
                lblKOSU.Text = Format(DateDiff(DateInterval.Day, CDate(Format(CInt(.Item("SSDATE")), "0000/00/00")), CDate(Format(gintInS_Date, "0000/00/00"))) + 1, "#0")
            End If
            ' URKEI is shown with thousands separators and rounded to a whole number. The margin
            ' below is computed from the unrounded decimal values, not from this text.
            lblURKEI.Text = Format(CDec(.Item("URKEI")), "#,##0")
            ' A zero URKEI would divide by zero. A zero DKEI is also shown blank rather than as
            ' 100%.
            If CDec(.Item("DKEI")) = 0 Or CDec(.Item("URKEI")) = 0 Then
                lblSORI.Text = ""
            Else
                ' Margin is rounded to a whole percent. For example, URKEI 10,000 and DKEI 6,000
                ' give (10000 - 6000) / 10000 * 100 = 40%.
                lblSORI.Text = Format(((CDec(.Item("URKEI")) - CDec(.Item("DKEI"))) / CDec(.Item("URKEI"))) * 100, "#0") & "%"
            End If
        End With

        ''''''''''''''''''''''
        ''プログレスバー設定
        ''''''''''''''''''''''

        mintI = mintI + 1
        ' Index 0 was set to the row count in DataInitialize, so the bar runs from 0 up to that
        ' count as rows are fetched.
        gcntFP.mcntFPintPbar(1) = mintI 'プログレスバーの点灯
        ' The display is refreshed after mintI has advanced, so after the last row the bar reports
        ' the full row count set as its maximum in DataInitialize.
        gcntFP.cntsubFP_Disp(6) '進捗状況の表示
        ' Setting EOF to False tells ActiveReports that this call produced a record. ActiveReports
        ' then formats and prints Detail and raises FetchData again, until the check at the top
        ' sets EOF to True.
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Loads the item picture for one maker and number into the detail picture control, or hides
    ''' the control when no file is found.
    ''' </summary>
    Private Sub subImage_get(ByVal intMaker As Integer, ByVal strHinban As String)

        Dim strNoImagePath As String
        Dim strJPGPath As String
        Dim strBMPPath As String

        ' A "/" in the number would be read as a path separator, so it is replaced to keep the
        ' number a single file name.
        strHinban = Replace(strHinban, "/", "_")

        ' Lookup order is <maker>\<number>.jpg, then .bmp, then the shared NON_IMAGE.jpg. If none
        ' exists, the picture is hidden.
        strJPGPath = "Z:\MATE\IMAGE\" & Format(intMaker, "#0") & "\" & strHinban & ".jpg"
        strBMPPath = "Z:\MATE\IMAGE\" & Format(intMaker, "#0") & "\" & strHinban & ".bmp"
        strNoImagePath = "Z:\MATE\IMAGE\NON_IMAGE.jpg"

        ' This is reset on every record because an earlier record with no image may have hidden
        ' the control.
        Me.Image.Visible = True

        ' The stream opened for the previous record is closed before a new one is opened, so this
        ' method holds at most one picture file open at a time.
        If mfstrImage IsNot Nothing Then mfstrImage.Close()

        ' File.Exists returns False both for a missing file and when the path cannot be checked,
        ' for example on an unreachable drive. Either case falls through to the next candidate and
        ' finally to hiding the picture.
        If IO.File.Exists(strJPGPath) = True Then
            ' Image.FromStream requires its stream to stay open for as long as the image is used.
            ' Disposing the stream here would make the picture fail when it is drawn.
            mfstrImage = New IO.FileStream(strJPGPath, IO.FileMode.Open, IO.FileAccess.Read)
            Me.Image.Image = System.Drawing.Image.FromStream(mfstrImage)
        ElseIf IO.File.Exists(strBMPPath) = True Then
            ' A .bmp is used only when no .jpg exists for the same maker and number, so a .jpg
            ' wins when both are present.
            mfstrImage = New IO.FileStream(strBMPPath, IO.FileMode.Open, IO.FileAccess.Read)
            Me.Image.Image = System.Drawing.Image.FromStream(mfstrImage)
        ElseIf IO.File.Exists(strNoImagePath) = True Then
            ' The shared placeholder is used only when neither picture file exists for this maker
            ' and number. It is opened again for every record that needs it.
            mfstrImage = New IO.FileStream(strNoImagePath, IO.FileMode.Open, IO.FileAccess.Read)
            Me.Image.Image = System.Drawing.Image.FromStream(mfstrImage)
        Else
            ' When nothing is found, the control is only hidden. Its Image property keeps the
            ' earlier picture, and the Visible = True reset above is what makes the control show
            ' again for the next record that has a file.
            Me.Image.Visible = False
        End If

    End Sub

    Private Sub Detail_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.BeforePrint

    End Sub
    ''' <summary>
    ''' This runs after FetchData for the same record. It reads mintSub, mintBumon_M and
    ''' mintBumon_S, which FetchData stores in class fields, so those values must be set there
    ''' before Format runs.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' lblHBumonCD, lblHBumonNM and lblHBumonNM_S are page header controls (indices 57, 56 and
        ' 60 in InitializeReport), yet this Detail handler rewrites them for every record.
        lblHBumonCD.Visible = True

        ' Numbering restarts at 1 whenever SUB differs from the previous record, so No. counts
        ' items within one SUB group. mintBakSub starts at 0, so the first record gets No.1 when
        ' its SUB is nonzero. If rows with the same SUB are not adjacent, that SUB is numbered
        ' again from 1.
        If mintBakSub <> mintSub Then
            ' SUB values 3, 3, 5, 3 in that order give Ｎｏ.1, Ｎｏ.2, Ｎｏ.1 and Ｎｏ.1. A first record
            ' whose SUB is 0 matches the initial mintBakSub and gets Ｎｏ.2, because mintCO starts
            ' at 1 and is incremented.
            mintCO = 1
        Else
            mintCO = mintCO + 1
        End If

        ' mintBakSub is updated after the comparison, so at this point it always holds the SUB of
        ' the record formatted last.
        mintBakSub = mintSub
        ' "#0" gives at least one digit with no separators; the third item of a group reads Ｎｏ.3.
        lblNO.Text = "Ｎｏ." & Format(mintCO, "#0")

        If gintRbn3_Type = 1 Then
            ' The code is printed as main-sub; for example, 12 and 3 give "12-3". A sub value of 0
            ' names only the main department.
            lblHBumonCD.Text = Format(mintBumon_M, "#0") & "-" & Format(mintBumon_S, "#0")
            lblHBumonNM.Text = fncBumon_Nm_Get(mintBumon_M, 0)
            If mintBumon_S = 0 Then
                ' Blanking the label when the sub number is 0 keeps an earlier record's sub
                ' department name from carrying over to a record that has none.
                lblHBumonNM_S.Text = ""
            Else
                lblHBumonNM_S.Text = fncBumon_Nm_Get(mintBumon_M, mintBumon_S)
            End If
            ' Chr(92) is a backslash, which ActiveReports treats as a bookmark level separator.
            ' Each item therefore appears in the bookmark tree under an entry for its group.
            Detail.AddBookmark("(アイテム:" & lblBUMONcd.Text & ")" & lblHBumonNM.Text & Chr(92) & "(品番:" & lblHINBAN.Text & ")" & lblName.Text)
        Else
            ' In this mode, the group code is SUB itself and its name is looked up as a maker
            ' number. This matches DataInitialize, which gives lblHBUMON the C_メーカー caption when
            ' gintRbn3_Type is not 1.
            lblHBumonCD.Text = Format(mintSub, "#0")
            lblHBumonNM.Text = fncmaker_Nm_Get(mintSub)
            ' There is no sub name in this mode, so the label is blanked on every record rather
            ' than left holding text from a different mode or record.
            lblHBumonNM_S.Text = ""
            Detail.AddBookmark("(ブランド:" & lblBUMONcd.Text & ")" & lblHBumonNM.Text & Chr(92) & "(品番:" & lblHINBAN.Text & ")" & lblName.Text)
        End If


    End Sub

    Public Sub New()
        ' The layout is loaded in the constructor, so every control field is bound before any
        ' report event touches it.
        MyBase.New()
        Me.InitializeReport()
    End Sub

#Region "ActiveReports デザイナーで生成されたコード"
    ''' <summary>
    ''' Sections are declared WithEvents, so the Handles clauses such as Detail.Format and
    ''' Detail.BeforePrint attach when InitializeReport assigns these fields. An event raised before
    ''' that assignment reaches no handler in this class.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    Private TextBox As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' The fields from here to lblHBumonNM_S are page header controls, bound in InitializeReport to
    ''' positions 0 to 60 in the order listed there, not the order declared here.
    ''' </summary>
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private lblPGID As DataDynamics.ActiveReports.Label
    Private lblVER As DataDynamics.ActiveReports.Label
    Private lblSEQ As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVER As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private lblPagekara As DataDynamics.ActiveReports.Label
    Private lblPage As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lbl1 to lbl10, each with its From, To and kara label, form ten search condition slots that
    ''' Sub検索条件設定 fills. lbl11 to lbl13 carry the three radio group captions set in sub検索条件設定処理.
    ''' </summary>
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1kara As DataDynamics.ActiveReports.Label
    Private lbl2kara As DataDynamics.ActiveReports.Label
    Private lbl4kara As DataDynamics.ActiveReports.Label
    Private lbl3kara As DataDynamics.ActiveReports.Label
    Private lbl1from As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5kara As DataDynamics.ActiveReports.Label
    Private lbl6kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7kara As DataDynamics.ActiveReports.Label
    Private lbl8kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10kara As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl9kara As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblHBumonNM, lblHBumonCD and lblHBumonNM_S are rewritten by Detail_Format for every record.
    ''' lblHBUMON and txtSubTitle are written once in DataInitialize.
    ''' </summary>
    Private lblHBumonNM As DataDynamics.ActiveReports.Label
    Private lblHBumonCD As DataDynamics.ActiveReports.Label
    Private lblHBUMON As DataDynamics.ActiveReports.Label
    Private txtSubTitle As DataDynamics.ActiveReports.TextBox
    Private lblHBumonNM_S As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblBUMONNM, lblBUMONcd and lblbumonaaa belong to GroupHeader1. Detail_Format reads
    ''' lblBUMONcd's text into each bookmark, and no method in this class assigns that text.
    ''' </summary>
    Private lblBUMONNM As DataDynamics.ActiveReports.Label
    Private lblBUMONcd As DataDynamics.ActiveReports.Label
    Private lblbumonaaa As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' From here to Image, the fields are Detail controls, bound to positions 0 to 141 of the
    ''' Detail section in InitializeReport.
    ''' </summary>
    Private LineB As DataDynamics.ActiveReports.Line
    Private LineD As DataDynamics.ActiveReports.Line
    Private Line2 As DataDynamics.ActiveReports.Line
    Private lblTOTAL As DataDynamics.ActiveReports.Label
    Private lblCOL10 As DataDynamics.ActiveReports.Label
    Private lblCOL09 As DataDynamics.ActiveReports.Label
    Private lblCOL05 As DataDynamics.ActiveReports.Label
    Private lblCOL06 As DataDynamics.ActiveReports.Label
    Private lblCOL07 As DataDynamics.ActiveReports.Label
    Private lblCOL08 As DataDynamics.ActiveReports.Label
    Private lblCOL04 As DataDynamics.ActiveReports.Label
    Private lblCOL03 As DataDynamics.ActiveReports.Label
    Private lblCOL02 As DataDynamics.ActiveReports.Label
    Private lblCOL01 As DataDynamics.ActiveReports.Label
    Private lblCOLOR As DataDynamics.ActiveReports.Label
    Private lblSIZ10 As DataDynamics.ActiveReports.Label
    Private lblSIZ09 As DataDynamics.ActiveReports.Label
    Private lblSIZ05 As DataDynamics.ActiveReports.Label
    Private lblSIZ06 As DataDynamics.ActiveReports.Label
    Private lblSIZ07 As DataDynamics.ActiveReports.Label
    Private lblSIZ08 As DataDynamics.ActiveReports.Label
    Private lblSIZ04 As DataDynamics.ActiveReports.Label
    Private lblSIZ03 As DataDynamics.ActiveReports.Label
    Private lblSIZ02 As DataDynamics.ActiveReports.Label
    Private lblSIZ01 As DataDynamics.ActiveReports.Label
    Private lblSize As DataDynamics.ActiveReports.Label
    Private LBLZAI As DataDynamics.ActiveReports.Label
    Private lblHI As DataDynamics.ActiveReports.Label
    Private lblUri As DataDynamics.ActiveReports.Label
    Private lblZen As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' The quantity labels are interleaved by slot in the layout, with lblZAIn and lbl1Kosun to
    ''' lbl3Kosun kept together for each n. FetchData finds the same controls by name when it clears
    ''' them, so both the field names and the layout names must stay as they are.
    ''' </summary>
    Private lblZAI01 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu1 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu1 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu1 As DataDynamics.ActiveReports.Label
    Private lblZAI02 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu2 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu2 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu2 As DataDynamics.ActiveReports.Label
    Private lblZAI03 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu3 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu3 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu3 As DataDynamics.ActiveReports.Label
    Private lblZAI04 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu4 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu4 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu4 As DataDynamics.ActiveReports.Label
    Private lblZAI05 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu5 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu5 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu5 As DataDynamics.ActiveReports.Label
    Private lblZAI06 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu6 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu6 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu6 As DataDynamics.ActiveReports.Label
    Private lblZAI07 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu7 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu7 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu7 As DataDynamics.ActiveReports.Label
    Private lblZAI08 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu8 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu8 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu8 As DataDynamics.ActiveReports.Label
    Private lblZAI09 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu9 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu9 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu9 As DataDynamics.ActiveReports.Label
    Private lblZAI10 As DataDynamics.ActiveReports.Label
    Private lbl1Kosu10 As DataDynamics.ActiveReports.Label
    Private lbl2Kosu10 As DataDynamics.ActiveReports.Label
    Private lbl3Kosu10 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblTZAI, lbl1KosuT to lbl4KosuT and lblSKosuT receive the per-record totals, which FetchData
    ''' writes whatever the record's COUNT.
    ''' </summary>
    Private lblTZAI As DataDynamics.ActiveReports.Label
    Private lbl1KosuT As DataDynamics.ActiveReports.Label
    Private lbl2KosuT As DataDynamics.ActiveReports.Label
    Private lbl3KosuT As DataDynamics.ActiveReports.Label
    Private lblPoint As DataDynamics.ActiveReports.Label
    Private Line5 As DataDynamics.ActiveReports.Line
    Private lbl素材 As DataDynamics.ActiveReports.Label
    Private lbl品番 As DataDynamics.ActiveReports.Label
    Private LineA As DataDynamics.ActiveReports.Line
    Private LineC As DataDynamics.ActiveReports.Line
    Private Line As DataDynamics.ActiveReports.Line
    Private lblブランド As DataDynamics.ActiveReports.Label
    Private lbl上代 As DataDynamics.ActiveReports.Label
    Private lblHINBAN As DataDynamics.ActiveReports.Label
    Private lblMaker As DataDynamics.ActiveReports.Label
    Private lblName As DataDynamics.ActiveReports.Label
    Private lblUkin As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line17 As DataDynamics.ActiveReports.Line
    Private Line18 As DataDynamics.ActiveReports.Line
    Private Line19 As DataDynamics.ActiveReports.Line
    Private Line20 As DataDynamics.ActiveReports.Line
    Private Line21 As DataDynamics.ActiveReports.Line
    Private Line22 As DataDynamics.ActiveReports.Line
    Private lblSOZAI As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' PictureItem is a Public Picture control at Detail position 107, separate from Image. Neither
    ''' subImage_get nor FetchData writes to PictureItem.
    ''' </summary>
    Public PictureItem As DataDynamics.ActiveReports.Picture
    Private lblNO As DataDynamics.ActiveReports.Label
    Private lblURKEI As DataDynamics.ActiveReports.Label
    Private lblSORI As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu1 As DataDynamics.ActiveReports.Label
    Private lblSKosu1 As DataDynamics.ActiveReports.Label
    Private Line23 As DataDynamics.ActiveReports.Line
    Private Line24 As DataDynamics.ActiveReports.Line
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu2 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu3 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu4 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu5 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu6 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu7 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu8 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu9 As DataDynamics.ActiveReports.Label
    Private lbl4Kosu10 As DataDynamics.ActiveReports.Label
    Private lbl4KosuT As DataDynamics.ActiveReports.Label
    Private lblSKosu2 As DataDynamics.ActiveReports.Label
    Private lblSKosu3 As DataDynamics.ActiveReports.Label
    Private lblSKosu4 As DataDynamics.ActiveReports.Label
    Private lblSKosu5 As DataDynamics.ActiveReports.Label
    Private lblSKosu6 As DataDynamics.ActiveReports.Label
    Private lblSKosu7 As DataDynamics.ActiveReports.Label
    Private lblSKosu8 As DataDynamics.ActiveReports.Label
    Private lblSKosu9 As DataDynamics.ActiveReports.Label
    Private lblSKosu10 As DataDynamics.ActiveReports.Label
    Private lblSKosuT As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private lblKOSU As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Image is the Picture control that subImage_get loads and shows or hides for each record. Its
    ''' name shadows nothing in this class, so Me.Image always refers to this control here.
    ''' </summary>
    Private Image As DataDynamics.ActiveReports.Picture

    Public Sub InitializeReport()
        ' The fields below are bound by their position inside each section of the loaded layout,
        ' not by name. Adding, removing or reordering controls in the layout shifts every later
        ' index, and the casts then fail or bind the wrong control.
        Me.LoadLayout(Me.GetType, "SK5103.RptSK5103_Out.rpx")
        ' The seven sections are looked up by name, unlike the controls below. Renaming a section
        ' in the layout breaks only the matching line here, not the others.
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' PageHeader positions 0 to 60 are bound in one run with no gaps. Each CType must match
        ' the control's actual type at that position, Label, TextBox or Line, or it throws
        ' InvalidCastException when the report is constructed.
        Me.TextBox = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblPGID = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblVER = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblSEQ = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVER = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.lblPagekara = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblPage = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl1kara = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl2kara = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl4kara = CType(Me.PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl3kara = CType(Me.PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl1from = CType(Me.PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.PageHeader.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.PageHeader.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.PageHeader.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.PageHeader.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.PageHeader.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.PageHeader.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl5kara = CType(Me.PageHeader.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl6kara = CType(Me.PageHeader.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.PageHeader.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.PageHeader.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.PageHeader.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.PageHeader.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.PageHeader.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.PageHeader.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl7kara = CType(Me.PageHeader.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl8kara = CType(Me.PageHeader.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.PageHeader.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.PageHeader.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.PageHeader.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.PageHeader.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.PageHeader.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.PageHeader.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl10kara = CType(Me.PageHeader.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.PageHeader.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.PageHeader.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.PageHeader.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.PageHeader.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9kara = CType(Me.PageHeader.Controls(51), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.PageHeader.Controls(52), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.PageHeader.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.PageHeader.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.PageHeader.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lblHBumonNM = CType(Me.PageHeader.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lblHBumonCD = CType(Me.PageHeader.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblHBUMON = CType(Me.PageHeader.Controls(58), DataDynamics.ActiveReports.Label)
        Me.txtSubTitle = CType(Me.PageHeader.Controls(59), DataDynamics.ActiveReports.TextBox)
        Me.lblHBumonNM_S = CType(Me.PageHeader.Controls(60), DataDynamics.ActiveReports.Label)
        ' GroupHeader1 holds three controls at positions 0 to 2. GroupFooter1, PageFooter and
        ' ReportHeader have no controls bound here.
        Me.lblBUMONNM = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblBUMONcd = CType(Me.GroupHeader1.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblbumonaaa = CType(Me.GroupHeader1.Controls(2), DataDynamics.ActiveReports.Label)
        ' Detail positions 0 to 141 are bound in order. Lines, labels and pictures are mixed, so a
        ' shift of even one position usually turns into a cast failure rather than a silent
        ' mix-up.
        Me.LineB = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Line)
        Me.LineD = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Line)
        Me.Line2 = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Line)
        Me.lblTOTAL = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblCOL10 = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblCOL09 = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblCOL05 = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblCOL06 = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblCOL07 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblCOL08 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblCOL04 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblCOL03 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblCOL02 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblCOL01 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblCOLOR = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblSIZ10 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblSIZ09 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblSIZ05 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblSIZ06 = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblSIZ07 = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblSIZ08 = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblSIZ04 = CType(Me.Detail.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblSIZ03 = CType(Me.Detail.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lblSIZ02 = CType(Me.Detail.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lblSIZ01 = CType(Me.Detail.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lblSize = CType(Me.Detail.Controls(25), DataDynamics.ActiveReports.Label)
        Me.LBLZAI = CType(Me.Detail.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lblHI = CType(Me.Detail.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lblUri = CType(Me.Detail.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lblZen = CType(Me.Detail.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lblZAI01 = CType(Me.Detail.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu1 = CType(Me.Detail.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu1 = CType(Me.Detail.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu1 = CType(Me.Detail.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblZAI02 = CType(Me.Detail.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu2 = CType(Me.Detail.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu2 = CType(Me.Detail.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu2 = CType(Me.Detail.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lblZAI03 = CType(Me.Detail.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu3 = CType(Me.Detail.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu3 = CType(Me.Detail.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu3 = CType(Me.Detail.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lblZAI04 = CType(Me.Detail.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu4 = CType(Me.Detail.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu4 = CType(Me.Detail.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu4 = CType(Me.Detail.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lblZAI05 = CType(Me.Detail.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu5 = CType(Me.Detail.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu5 = CType(Me.Detail.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu5 = CType(Me.Detail.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lblZAI06 = CType(Me.Detail.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu6 = CType(Me.Detail.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu6 = CType(Me.Detail.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu6 = CType(Me.Detail.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lblZAI07 = CType(Me.Detail.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu7 = CType(Me.Detail.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu7 = CType(Me.Detail.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu7 = CType(Me.Detail.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblZAI08 = CType(Me.Detail.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu8 = CType(Me.Detail.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu8 = CType(Me.Detail.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu8 = CType(Me.Detail.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblZAI09 = CType(Me.Detail.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu9 = CType(Me.Detail.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu9 = CType(Me.Detail.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu9 = CType(Me.Detail.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblZAI10 = CType(Me.Detail.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl1Kosu10 = CType(Me.Detail.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl2Kosu10 = CType(Me.Detail.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl3Kosu10 = CType(Me.Detail.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblTZAI = CType(Me.Detail.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl1KosuT = CType(Me.Detail.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl2KosuT = CType(Me.Detail.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl3KosuT = CType(Me.Detail.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lblPoint = CType(Me.Detail.Controls(74), DataDynamics.ActiveReports.Label)
        Me.Line5 = CType(Me.Detail.Controls(75), DataDynamics.ActiveReports.Line)
        Me.lbl素材 = CType(Me.Detail.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl品番 = CType(Me.Detail.Controls(77), DataDynamics.ActiveReports.Label)
        Me.LineA = CType(Me.Detail.Controls(78), DataDynamics.ActiveReports.Line)
        Me.LineC = CType(Me.Detail.Controls(79), DataDynamics.ActiveReports.Line)
        Me.Line = CType(Me.Detail.Controls(80), DataDynamics.ActiveReports.Line)
        Me.lblブランド = CType(Me.Detail.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lbl上代 = CType(Me.Detail.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lblHINBAN = CType(Me.Detail.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lblMaker = CType(Me.Detail.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lblName = CType(Me.Detail.Controls(85), DataDynamics.ActiveReports.Label)
        Me.lblUkin = CType(Me.Detail.Controls(86), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.Detail.Controls(87), DataDynamics.ActiveReports.Line)
        Me.Line6 = CType(Me.Detail.Controls(88), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.Detail.Controls(89), DataDynamics.ActiveReports.Line)
        Me.Line8 = CType(Me.Detail.Controls(90), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.Detail.Controls(91), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.Detail.Controls(92), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.Detail.Controls(93), DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(Me.Detail.Controls(94), DataDynamics.ActiveReports.Line)
        Me.Line12 = CType(Me.Detail.Controls(95), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.Detail.Controls(96), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.Detail.Controls(97), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.Detail.Controls(98), DataDynamics.ActiveReports.Line)
        Me.Line16 = CType(Me.Detail.Controls(99), DataDynamics.ActiveReports.Line)
        Me.Line17 = CType(Me.Detail.Controls(100), DataDynamics.ActiveReports.Line)
        Me.Line18 = CType(Me.Detail.Controls(101), DataDynamics.ActiveReports.Line)
        Me.Line19 = CType(Me.Detail.Controls(102), DataDynamics.ActiveReports.Line)
        Me.Line20 = CType(Me.Detail.Controls(103), DataDynamics.ActiveReports.Line)
        Me.Line21 = CType(Me.Detail.Controls(104), DataDynamics.ActiveReports.Line)
        Me.Line22 = CType(Me.Detail.Controls(105), DataDynamics.ActiveReports.Line)
        Me.lblSOZAI = CType(Me.Detail.Controls(106), DataDynamics.ActiveReports.Label)
        Me.PictureItem = CType(Me.Detail.Controls(107), DataDynamics.ActiveReports.Picture)
        Me.lblNO = CType(Me.Detail.Controls(108), DataDynamics.ActiveReports.Label)
        Me.lblURKEI = CType(Me.Detail.Controls(109), DataDynamics.ActiveReports.Label)
        Me.lblSORI = CType(Me.Detail.Controls(110), DataDynamics.ActiveReports.Label)
        Me.Label = CType(Me.Detail.Controls(111), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.Detail.Controls(112), DataDynamics.ActiveReports.Label)
        ' lbl4Kosu1 and lblSKosu1 sit at positions 113 and 114, apart from lbl4Kosu2 to lbl4Kosu10
        ' at 119 onward and lblSKosu2 onward at 129. Each label's index must be checked on its own
        ' when the layout is edited.
        Me.lbl4Kosu1 = CType(Me.Detail.Controls(113), DataDynamics.ActiveReports.Label)
        Me.lblSKosu1 = CType(Me.Detail.Controls(114), DataDynamics.ActiveReports.Label)
        Me.Line23 = CType(Me.Detail.Controls(115), DataDynamics.ActiveReports.Line)
        Me.Line24 = CType(Me.Detail.Controls(116), DataDynamics.ActiveReports.Line)
        Me.Label2 = CType(Me.Detail.Controls(117), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.Detail.Controls(118), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu2 = CType(Me.Detail.Controls(119), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu3 = CType(Me.Detail.Controls(120), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu4 = CType(Me.Detail.Controls(121), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu5 = CType(Me.Detail.Controls(122), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu6 = CType(Me.Detail.Controls(123), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu7 = CType(Me.Detail.Controls(124), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu8 = CType(Me.Detail.Controls(125), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu9 = CType(Me.Detail.Controls(126), DataDynamics.ActiveReports.Label)
        Me.lbl4Kosu10 = CType(Me.Detail.Controls(127), DataDynamics.ActiveReports.Label)
        Me.lbl4KosuT = CType(Me.Detail.Controls(128), DataDynamics.ActiveReports.Label)
        Me.lblSKosu2 = CType(Me.Detail.Controls(129), DataDynamics.ActiveReports.Label)
        Me.lblSKosu3 = CType(Me.Detail.Controls(130), DataDynamics.ActiveReports.Label)
        Me.lblSKosu4 = CType(Me.Detail.Controls(131), DataDynamics.ActiveReports.Label)
        Me.lblSKosu5 = CType(Me.Detail.Controls(132), DataDynamics.ActiveReports.Label)
        Me.lblSKosu6 = CType(Me.Detail.Controls(133), DataDynamics.ActiveReports.Label)
        Me.lblSKosu7 = CType(Me.Detail.Controls(134), DataDynamics.ActiveReports.Label)
        Me.lblSKosu8 = CType(Me.Detail.Controls(135), DataDynamics.ActiveReports.Label)
        Me.lblSKosu9 = CType(Me.Detail.Controls(136), DataDynamics.ActiveReports.Label)
        Me.lblSKosu10 = CType(Me.Detail.Controls(137), DataDynamics.ActiveReports.Label)
        Me.lblSKosuT = CType(Me.Detail.Controls(138), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.Detail.Controls(139), DataDynamics.ActiveReports.Label)
        Me.lblKOSU = CType(Me.Detail.Controls(140), DataDynamics.ActiveReports.Label)
        ' Image is the last Detail control, at 141. Any control added at the end of the Detail
        ' layout falls after it and needs a new line here.
        Me.Image = CType(Me.Detail.Controls(141), DataDynamics.ActiveReports.Picture)
    End Sub

#End Region

    ''' <summary>
    ''' Fills the header search condition labels from the print range form, then sets the three
    ''' radio group captions.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        ' dtbtitle is a local table used only to order the conditions. It never reaches the
        ' report's data source, only the header labels.
        Dim dtbtitle As New DataTable '検索条件テーブル
        Dim strSORT As String
        Dim intj As Integer

        ' The sort expression names the POSY column with no direction, so DataView sorts
        ' ascending. A smaller POSY lands in an earlier header slot.
        strSORT = " POSY "

        ' The five columns must exist before any row is written, since Sub検索条件格納 assigns every
        ' value by column name. The table is new here, so the column additions in
        ' subdtbTitle_New_Set do not collide.
        Call subdtbTitle_New_Set(dtbtitle)

        ' intj starts at -1 and is passed ByRef. After the fill, it holds the index of the last
        ' row added, which is the bound Sub検索条件設定 loops to.
        intj = -1
        Sub検索条件格納(dtbtitle, intj)

        Dim dv2 As DataView = dtbtitle.DefaultView
        Dim dtbSORT2 As DataTable = dtbtitle.Clone

        ' Rows were added in item-index order; sorting by POSY prints the conditions in POSY order
        ' instead. ImportRow copies each row into the clone, so clearing dtbtitle afterwards
        ' leaves the sorted copy intact.
        dv2.Sort = strSORT

        ' Each row is copied through the view in sorted order. ImportRow keeps values and row
        ' state, so the clone ends up with the same rows in POSY order.
        For Each dr2 As DataRowView In dv2
            dtbSORT2.ImportRow(dr2.Row)
        Next
        ' After this swap, dtbtitle refers to the sorted copy, and the emptied original is no
        ' longer used.
        dtbtitle.Clear()
        dtbtitle = dtbSORT2


        ' intj counts the rows added to the unsorted table. ImportRow copied every one of them, so
        ' it is also the last valid index of the sorted copy passed here.
        Call Sub検索条件設定(dtbtitle, intj)

        ' Clearing the local reference ends this method's use of the table; Sub検索条件設定 received it
        ' ByVal and kept no reference of its own.
        dtbtitle = Nothing
        Dim i As Integer

        i = C_ラジオ2
        ' Radio group 2 prints in lbl11, group 1 in lbl12 and group 3 in lbl13, each only when its
        ' flag is cnst印字するとき. A choice outside 1 to 8 makes the label visible but leaves its
        ' layout text unchanged.
        If gudtラジオボックス項目Data(i).mintFlag = cnst印字するとき Then
            lbl11.Visible = True
            ' The selected type number picks the matching mstrchkNm field. For example, type 3
            ' prints mstrGbxNm, two spaces, then mstrchkNm3.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select
        End If

        '店舗選択時
        i = C_ラジオ1
        If gudtラジオボックス項目Data(i).mintFlag = cnst印字するとき Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select
        End If

        '分類選択時
        i = C_ラジオ3
        If gudtラジオボックス項目Data(i).mintFlag = cnst印字するとき Then
            lbl13.Visible = True
            ' gintRbn3_Type is the same flag that DataInitialize, FetchData and Detail_Format
            ' test. There, 1 groups the header by BUMON_M and BUMON_S, and any other value groups
            ' it by SUB as a maker number.
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select
        End If

    End Sub

    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        ' Clear removes rows only; the columns are added every time. Calling this twice on the
        ' same table therefore throws a duplicate-column error, so it must get a fresh table.
        dtbtitle.Clear()
        ' NAME, FROM and To are strings, while POSY and TOFLAG are integers. The integer type of
        ' POSY makes the sort numeric, so 10 follows 9 rather than 1.
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' Rows write this column as dr("TO"). DataTable resolves a column name case-insensitively
        ' when only one column matches, so "To" and "TO" name the same column. Adding a second
        ' column differing only in case would break that lookup.
        dtbtitle.Columns.Add("To", GetType(String))
        ' TOFLAG carries each item's mintToTxtFlag. Only the value 1 makes Sub検索条件設定 show the から
        ' separator and the end value.
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        ' With these defaults, rows that never set TO or TOFLAG carry "" and 0, and Sub検索条件設定 then
        ' leaves their range end and から label hidden.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     検索条件格納処理
    ''' </summary>
    ''' <param name="dtbTitle">title格納テーブル</param>
    ''' <param name="intJ">主キー対索引行No</param>
    ''' -----------------------------------------------------------------------------
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        ' dr is reassigned to a fresh NewRow before every Rows.Add, so no row object is added
        ' twice.
        Dim dr As DataRow
        Dim i As Integer


        ' Walks print range items 1 to 23; an index matching no cnt constant adds nothing. Every
        ' Rows.Add is paired with intJ + 1, so intJ ends as the row count minus one (-1 when no
        ' rows are added). Keep each pair together, or Sub検索条件設定 reads past the end of the table.
        For i = 1 To 23
            With gFrmプリント範囲
                Select Case i
                    Case cnt店舗
                        ' A store row is also written when processing is limited to one store,
                        ' even if the flag says not to print. The range end is filled only for all
                        ' stores, so a single store shows just the start value.
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Or gintIni処理店舗 <> cnst全店舗 Then

                            '店舗の記述後に改ページが入っている為、Flagはcnst印字しないので他の項目と分離
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt店舗From.Text
                            ' A single-store run reaches this point without the all-stores
                            ' condition, so its row keeps the default "" and 0 for TO and TOFLAG
                            ' and prints only the start value.
                            If gintIni処理店舗 = cnst全店舗 Then
                                dr("TO") = .txt店舗To.Text
                                dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If

                            dtbTitle.Rows.Add(dr)
                        End If
                        ' Flag value 10 adds a separate store row reading 自由選択 with no range end.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 10 Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt年月
                        ' The year-month row depends on the label's visibility on the print range
                        ' form, not on the item flag.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt年月From.Text
                            dr("TO") = .txt年月To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If

                    ' Unlike 年月, the date row follows the item flag. Its end value follows the
                    ' visibility of the end box on the form rather than a second flag.
                    Case cnt日付
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt日付From.Text
                            ' The end date is added only when its box is visible; otherwise the
                            ' row shows a single date with TOFLAG left at 0.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                dr("TO") = .txt日付To.Text
                                dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dr)
                        End If
                    ' The plain cases from here on share one shape. A row is added only when the
                    ' flag equals cnst印字するとき, and it copies that item's From and To box text and
                    ' its mintToTxtFlag into TOFLAG.
                    Case cnt大分類
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt大分類From.Text
                            dr("TO") = .txt大分類To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If

                    Case cnt分類
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt分類From.Text
                            dr("TO") = .txt分類To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If

                    Case cnt部門
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt部門From.Text
                            dr("TO") = .txt部門To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                        ' A free-selection flag adds a row reading 自由選択 with no range, in place of
                        ' the From and To box values.
                        If .gudt項目Data(i).mintFlag = cnst自由選択（NNSまとめ業態コード） Or .gudt項目Data(i).mintFlag = cnst自由選択（複数選択） Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0

                            dtbTitle.Rows.Add(dr)
                        End If

                    ' 仕入先, メーカー and 季節 follow 部門: a printing flag adds a From-To row, and a free
                    ' selection flag adds a 自由選択 row with TOFLAG 0, so no range end prints for it.
                    Case cnt仕入先
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt仕入先From.Text
                            dr("TO") = .txt仕入先To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                        If .gudt項目Data(i).mintFlag = cnst自由選択（NNSまとめ業態コード） Or .gudt項目Data(i).mintFlag = cnst自由選択（複数選択） Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0

                            dtbTitle.Rows.Add(dr)
                        End If

                    Case cntメーカー
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtメーカーFrom.Text
                            dr("TO") = .txtメーカーTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If

                        If .gudt項目Data(i).mintFlag = cnst自由選択（NNSまとめ業態コード） Or .gudt項目Data(i).mintFlag = cnst自由選択（複数選択） Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0

                            dtbTitle.Rows.Add(dr)
                        End If

                    Case cnt商品
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt商品From.Text
                            dr("TO") = .txt商品To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt得意先
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt得意先From.Text
                            dr("TO") = .txt得意先To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt担当者
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt担当者From.Text
                            dr("TO") = .txt担当者To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cntクラス
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtクラスFrom.Text
                            dr("TO") = .txtクラスTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt委託
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt委託From.Text
                            dr("TO") = .txt委託To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cntレポート
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtレポートFrom.Text
                            dr("TO") = .txtレポートTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cntレジ
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtレジFrom.Text
                            dr("TO") = .txtレジTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt品番
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt品番From.Text
                            dr("TO") = .txt品番to.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cntカラー
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtカラーFrom.Text
                            dr("TO") = .txtカラーTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cntサイズ
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txtサイズFrom.Text
                            dr("TO") = .txtサイズTo.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt季節
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt季節From.Text
                            dr("TO") = .txt季節To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If

                        If .gudt項目Data(i).mintFlag = cnst自由選択（NNSまとめ業態コード） Or .gudt項目Data(i).mintFlag = cnst自由選択（複数選択） Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0

                            dtbTitle.Rows.Add(dr)
                        End If

                    ' The four date items 年月日 to 年月日４ each have their own From and To boxes on the
                    ' print range form and are handled alike.
                    Case cnt年月日
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt年月日From.Text
                            dr("TO") = .txt年月日To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt年月日２
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt年月日２From.Text
                            dr("TO") = .txt年月日２To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt年月日３
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt年月日３From.Text
                            dr("TO") = .txt年月日３To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                    Case cnt年月日４
                        If .gudt項目Data(i).mintFlag = cnst印字するとき Then
                            intJ = intJ + 1
                            dr = dtbTitle.NewRow()
                            dr("POSY") = .gudt項目Data(i).mintPosY
                            dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            dr("FROM") = .txt年月日４From.Text
                            dr("TO") = .txt年月日４To.Text
                            dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(dr)
                        End If
                End Select
            End With
        Next

    End Sub
    ''' <summary>
    ''' The table passed here is the POSY-sorted copy, and intmax is the index of its last row.
    ''' Labels are made visible only for filled slots, so unused slots keep the visibility they have
    ''' in the layout.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim dr As DataRow
        Dim i As Integer
        ' Row i of the POSY-sorted table goes to header label set k + 1 when i equals cnt開始位置 + k,
        ' for k from 0 to 9. Rows outside that window are not printed. intmax must not exceed the
        ' last row index, or Rows(i) throws.
        For i = 0 To intmax
            ' The row is fetched before the Select, so every row up to intmax is read even when
            ' its index falls outside the ten slots.
            dr = dtbTitle.Rows(i)
            Select Case i
                Case cnt開始位置
                    ' TOFLAG 1 shows the から separator and the end value. Any other value prints
                    ' only the name and start value.
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl1kara.Visible = True
                        lbl1To.Visible = True
                        ' Under Option Strict Off, the TO value is converted to String on
                        ' assignment. The column default keeps it "" rather than DBNull when the
                        ' condition row never set it.
                        lbl1To.Text = dr("TO")
                    End If
                    ' The name and start value are shown for every filled slot, whatever TOFLAG
                    ' holds. A slot with TOFLAG 0 therefore reads as a single value.
                    lbl1.Visible = True
                    lbl1from.Visible = True
                    lbl1.Text = dr("NAME")
                    lbl1from.Text = dr("FROM")

                ' Slots 2 to 10 repeat the slot 1 pattern with their own label set. Row cnt開始位置 +
                ' k feeds lbl(k+1), lbl(k+1)From and, when TOFLAG is 1, lbl(k+1)kara and
                ' lbl(k+1)To.
                Case cnt開始位置 + 1
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl2kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = dr("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = dr("NAME")
                    lbl2From.Text = dr("FROM")
                Case cnt開始位置 + 2
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl3kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = dr("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = dr("NAME")
                    lbl3From.Text = dr("FROM")
                Case cnt開始位置 + 3
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl4kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = dr("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = dr("NAME")
                    lbl4From.Text = dr("FROM")
                Case cnt開始位置 + 4
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl5kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = dr("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = dr("NAME")
                    lbl5From.Text = dr("FROM")
                Case cnt開始位置 + 5
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl6kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = dr("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = dr("NAME")
                    lbl6From.Text = dr("FROM")
                Case cnt開始位置 + 6
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl7kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = dr("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = dr("NAME")
                    lbl7From.Text = dr("FROM")
                Case cnt開始位置 + 7
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl8kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = dr("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = dr("NAME")
                    lbl8From.Text = dr("FROM")
                Case cnt開始位置 + 8
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl9kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = dr("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = dr("NAME")
                    lbl9From.Text = dr("FROM")
                ' Slot 10 is the last one. For example, with 12 condition rows and cnt開始位置 equal
                ' to 0, rows 10 and 11 are read but never printed.
                Case cnt開始位置 + 9
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl10kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = dr("TO")
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = dr("NAME")
                    lbl10From.Text = dr("FROM")

            End Select
        Next

    End Sub

End Class
