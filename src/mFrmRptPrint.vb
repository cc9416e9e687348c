' Produces the RptSK5103_Out report in the way gintPrintType picks at load: 1 builds a preview in
' the viewer, 2 prints immediately to a configured or fallback printer, and 3 renders to a PDF
' file. Each path writes a log line with the header title, the document sequence number and the
' staff code. After the form is shown, the viewer toolbar loses two tools and gains Print (Id 333)
' and Close (Id 444) buttons. Those buttons and the F9/F1 keys lead to subPRINT_Go or Close.
Option Strict On
Option Explicit On

Imports System.Threading

Partial Public Class mFrmRptPrint

    Private Const mstrPGMID As String = "mFrmRptPrint"
    ''' <summary>
    ''' Signature used to pass subCreateRun to Viewer1.Invoke.
    ''' </summary>
    Delegate Sub CreateReportDelegate()

    Private Sub mFrmRptPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs before every output path; each log line below then reads
        ' gobjCommDB.mintPrintSEQ_999.
        gobjCommDB.pfcGetSysdate()
        gobjCommDB.pfcGetRrinrSEQ_999()

        Select Case gintPrintType
            Case 1 'プレビュー
                ' The thread only hands subCreateRun to Viewer1.Invoke, so the report is built on
                ' the viewer's UI thread; IsBackground keeps it from holding the process open.
                Dim th As New Thread(AddressOf subInvokeCreateRun)
                th.IsBackground = True
                th.SetApartmentState(ApartmentState.STA)
                th.Start()
                ' Written right after the thread starts, so it can precede the finished preview;
                ' spaces of both widths are stripped from the title and the number is padded to
                ' eight digits, e.g. 42 becomes 00000042.
                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "プレビュー ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

            Case 2 '即印字

                Dim objReport As New RptSK5103_Out
                Dim blnPrinterFound As Boolean = False 'プリントセット時は、Trueへ

                Viewer1.Document = objReport.Document

                '２重起動時は、ini上の値にて起動する。
                If gstrPrinterNm.Trim = "" Then
                Else
                    ' A non-blank gstrPrinterNm replaces the ini printer name for this print.
                    gstrIniプリンター = gstrPrinterNm
                End If

                ' With no printer named, or "NON", Print gets True, True as its first two flags;
                ' the matched-printer path below passes False for all three.
                If gstrIniプリンター = "" Or gstrIniプリンター = "NON" Then
                    objReport.Run(False)
                    objReport.Document.Print(True, True, False)
                Else
                    ' The name must match an installed printer exactly. If nothing matches,
                    ' blnPrinterFound stays False and the report prints as if no printer were set.
                    For Each printName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If printName = gstrIniプリンター Then
                            objReport.Document.Printer.PrinterName = gstrIniプリンター
                            objReport.Run(False)
                            objReport.Document.Print(False, False, False)
                            blnPrinterFound = True
                            Exit For
                        End If
                    Next
                    If blnPrinterFound = False Then
                        objReport.Run(False)
                        objReport.Document.Print(True, True, False)
                    End If
                End If

                ' The form closes before the log line is written.
                Me.Close()
                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "即印字 ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

            Case 3 'PDF
                Dim r As New RptSK5103_Out

                Me.Viewer1.Document = r.Document
                ' Run fills r.Document with pages, which Export then writes to
                ' mstrCSV_Write_File_Name.
                r.Run()
                'PDF ファイル出力 
                PdfExport1.Export(r.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
        End Select

    End Sub

    Private Sub subInvokeCreateRun()
        ' Invoke blocks this worker thread until subCreateRun finishes on the thread that owns
        ' Viewer1.
        Viewer1.Invoke(New CreateReportDelegate(AddressOf subCreateRun))
    End Sub

    Private Sub subCreateRun()
        Dim p As New RptSK5103_Out

        Me.Viewer1.Document = p.Document
        ' gintIniTotalPage of 1 selects Run(True); any other value uses the parameterless Run.
        If gintIniTotalPage = 1 Then
            p.Run(True)
        Else
            p.Run()
        End If
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        With Me
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
            .BringToFront()

            .Viewer1.ReportViewer.Zoom = 0.83

            ' Index 4 is removed before index 2 so the first removal does not shift the second
            ' target.
            .Viewer1.Toolbar.Tools.RemoveAt(4)
            .Viewer1.Toolbar.Tools.RemoveAt(2)

        End With

        ' ToolBarのイメージ生成
        Dim Tb_Print As New DataDynamics.ActiveReports.Toolbar.Button()     ' 印刷
        With Tb_Print
            .Caption = "F9 印刷"
            .ToolTip = "印刷"
            .ImageIndex = 1
            .ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.ToggleButton
            ' ToolClick matches this Id to start printing.
            .Id = 333
        End With
        Me.Viewer1.Toolbar.Tools.Insert(20, Tb_Print)
        Tb_Print = Nothing


        Dim Tb_End As New DataDynamics.ActiveReports.Toolbar.Button()
        With Tb_End
            .Caption = "F1 終了"
            .ToolTip = "終了"
            .ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.PushButton
            .Id = 444
        End With
        ' Inserting at 2 moves the Print button inserted above one place further along.
        Me.Viewer1.Toolbar.Tools.Insert(2, Tb_End)
        Tb_End = Nothing

    End Sub

    Private Sub Viewer1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Viewer1.KeyDown

        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                Me.Close()
            Case Windows.Forms.Keys.F9
                Call subPRINT_Go()
        End Select

    End Sub

    Private Sub Viewer1_ToolClick(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs) Handles Viewer1.ToolClick

        With e

            ' Print Click ID = 333
            If .Tool.Id = 333 Then
                Call subPRINT_Go()

            ' Close Click ID = 444
            ElseIf .Tool.Id = 444 Then
                Me.Close()
            End If

        End With


    End Sub

    ''' <summary>
    ''' Shows a print dialog bound to the viewer's printer, then prints the shown document and
    ''' closes the form; cancelling leaves the form open.
    ''' </summary>
    Private Sub subPRINT_Go()

        Me.Refresh()

        With New PrintDialog
            .Document = Viewer1.Document.Printer
            .AllowPrintToFile = False

            ' For more than one page the range is preset to every page, e.g. 5 pages gives 1 to 5;
            ' a single page keeps the dialog's defaults.
            If Viewer1.Document.Pages.Count > 1 Then
                .AllowSomePages = True

                .PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
                .PrinterSettings.FromPage = 1
                .PrinterSettings.ToPage = Viewer1.Document.Pages.Count
            End If

            If .ShowDialog() = DialogResult.OK Then

                Me.Cursor = Cursors.WaitCursor

                Me.Refresh()

                ' The dialog edited Viewer1.Document.Printer directly, so this print uses the
                ' chosen printer and page range.
                Viewer1.Document.Print(False, False, False)


                Me.Cursor = Cursors.Default

                Me.Close()

            End If

        End With
    End Sub

    Private Sub onEndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        Me.Close()

    End Sub
End Class
