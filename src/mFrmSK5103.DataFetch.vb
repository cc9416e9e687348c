' Builds the sales ranking data for the report and writes the PDF. Fncデータ取得実行 runs a fixed chain
' of steps over the shared tables gdtbMain, gdtbSub and gdtbHinban, and each step runs only while
' the previous ones succeeded. The steps compute the period, load and rank items, fetch product
' master data, set inventory dates and build gdtbMain. Then come four weekly aggregations, a
' returns aggregation and a cumulative aggregation, and a final sort. Every aggregation reuses the
' single gFrm集計明細 dialog in the same order: subPara_new, then parameter flags, then ShowDialog,
' then merge the result into gdtbMain through a numbered slot. The small range helpers copy the
' codes selected in the print-range pickers into that dialog's filter arrays. The PDF routine
' hands save settings to gobjCommDB and reports the outcome.
Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

    '''///***************************************************************************************
    ''' <summary>
    ''' 機能      : 仕入先（範囲指定 →  グループ集計用） 
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    '''///***************************************************************************************
    Private Sub sub仕入先_範囲_To_集計()
        Dim intMax As Integer
        Dim ii As Integer
        Dim jj As Integer
        ' Copies the code of every supplier entry flagged blnSEL into gFrm集計明細's supplier filter,
        ' packed from index 0. For example, with five entries where only the 2nd and 4th are
        ' selected, mudtSIIRE_SET ends with those two codes and mintSIIRE_Free_MAX is 2.
        intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細
            ' jj starts at -1 so the first selected entry lands at index 0, and mintSIIRE_Free_MAX
            ' is kept at jj+1, the number copied so far.
            jj = -1
            .gPara基本(7).blnWhereFlag = True
            ' The array is reset to empty so codes from an earlier run never carry over. With
            ' nothing selected it stays empty and the count stays 0, while the where flag above is
            ' still set.
            .mudtSIIRE_SET = New Integer() {}
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For ii = 0 To intMax - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(ii).blnSEL = True Then
                    jj = jj + 1
                    .mintSIIRE_Free_MAX = jj + 1
                    ' ReDim Preserve grows the array by one slot per selected entry and keeps the
                    ' codes already stored.
                    ReDim Preserve .mudtSIIRE_SET(jj)
                    .mudtSIIRE_SET(jj) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(ii).intCd
                End If
            Next ii
        End With
    End Sub

    '''///***************************************************************************************
    ''' <summary>
    ''' 機能      : メーカー（範囲指定 →  グループ集計用） 
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    '''///***************************************************************************************
    Private Sub subメーカー_範囲_To_集計()
        Dim intMax As Integer
        Dim ii As Integer
        Dim jj As Integer
        ' Same packing as the supplier routine, applied to the maker picker and the maker filter
        ' fields of gFrm集計明細.
        intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            jj = -1
            .gPara基本(8).blnWhereFlag = True
            .mudtMAKER_SET = New Integer() {}
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For ii = 0 To intMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(ii).blnSEL = True Then
                    jj = jj + 1
                    .mintMAKER_Free_MAX = jj + 1
                    ReDim Preserve .mudtMAKER_SET(jj)
                    .mudtMAKER_SET(jj) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(ii).intCd
                End If
            Next ii
        End With
    End Sub

    '''///***************************************************************************************
    ''' <summary>
    ''' 機能      : 季節（範囲指定 →  グループ集計用） 
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    '''///***************************************************************************************
    Private Sub sub季節_範囲_To_集計()
        Dim intMax As Integer
        Dim ii As Integer
        Dim jj As Integer
        ' Same packing again, for the season picker and the season filter fields.
        intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細
            jj = -1
            .gPara基本(29).blnWhereFlag = True
            .mudtKISETU_SET = New Integer() {}
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            For ii = 0 To intMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(ii).blnSEL = True Then
                    jj = jj + 1
                    .mintKISETU_Free_MAX = jj + 1
                    ReDim Preserve .mudtKISETU_SET(jj)
                    .mudtKISETU_SET(jj) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(ii).intCd
                End If
            Next ii
        End With
    End Sub

    '''///***************************************************************************************
    ''' <summary>
    ''' 処理      : PDF書出し
    ''' </summary>
    ''' <returns>なし</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''</history>
    '''///***************************************************************************************
    Private Function fncPDFFile_Out() As Integer
        ' Returns gobjCommDB's save status unchanged. The existing branch comments mark 1 as
        ' cancel and 2 as file being written, and 0 takes its own message. Any other value gets a
        ' generic message.
        Dim strFILE As String          ' PDFファイル名
        Dim intRTN As Integer

        'PDFファイルパス取得
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"                          ' タイトル表示
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        ' The default name is the header title with full-width and half-width spaces removed, an
        ' underscore, the program ID and .PDF. For example, title "A B" and ID "X1" give
        ' "AB_X1.PDF".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' The chosen file name and the status are read only after this call, because they are its
        ' outputs.
        gobjCommDB.pfcCSV_Write_Main()

        strFILE = gobjCommDB.mstrCSV_Write_File_Name
        intRTN = gobjCommDB.mintCSV_Write_Status
        ' In each branch the message is copied to the print-range form only when its lookup
        ' succeeds. The display call runs either way, so a failed lookup leaves the previous text
        ' showing.
        If intRTN = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intRTN = 1 Then                                                      'キャンセル
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        ElseIf intRTN = 2 Then                                                      'ファイルが書込み中
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then                                  'ディスク内に空きがない場合を想定
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        End If

        Return intRTN
    End Function

    '''///***************************************************************************************
    ''' <summary>
    ''' 機能      : データ取得実行 
    ''' </summary>
    ''' <returns>True  = データ取得ＯＫ</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''</history>
    '''///***************************************************************************************
    Private Function Fncデータ取得実行() As Boolean
        ' Each step after the setup runs only while blnRET is still True, and a step that returns
        ' False or a cancelled dialog makes all later steps skip. The sort at the label and the
        ' message reset still run, and the function returns False in that case.
        Dim blnRET As Boolean
        Dim dtmDate_w As Date
        Dim int基準日 As Integer
        Dim intID As Integer
        Dim dtbSort As DataTable
        Dim strSortAdd As String
        Dim dtv売上データ As DataView
        Dim drv売上データ As DataRowView

        blnRET = True
        bln処理 = True
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With
        'プログレスバー初期の設定
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 12
        ' The progress maximum is 12 and the current step starts at 1. Later steps set 2 to 12 in
        ' turn, and the weekly loop uses 6 to 9.
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ集計中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

        ' The record counter and all four working tables are emptied first, so rows from a
        ' previous run cannot mix into this one.
        mdecRec_Cnt = 0
        '一覧クリア
        gdtbMain.Clear()
        gdtbMAINSub.Clear()
        gdtbSub.Clear()
        gdtbHinban.Clear()

        '****************************************************************************
        '-->SK5103共通部分
        '-->共通部分有り 
        '****************************************************************************
        '週開始曜日設定
        gobj日付管理.mint週開始 = gintIni週開始曜日
        '期首設定
        gobj日付管理.mint期首 = gint期首
        '締日設定
        gobj日付管理.mint締日 = gint締日
        '日付範囲設定
        gintInS_Date = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
        ' Dates typed in yyyy/MM/dd form become eight-digit yyyyMMdd integers once the slashes are
        ' dropped. CInt throws if the text is not numeric after that.
        gintInE_Date = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

        gobj日付管理.mintStartDate = gintInS_Date
        gobj日付管理.mintEndDate = gintInS_Date
        '取得期間範囲
        gobj日付管理.Fnc日付範囲取得()
        gobj日付管理.Fnc年月範囲取得()

        ' gintRbn2_Type picks the period. 1 is the From day alone, and 2 to 5 take the 週, 月, ２半
        ' and 年 start and end dates that gobj日付管理 computed for the From date. 6 is the From to To
        ' range as entered. Any other value leaves gintS_Date and gintE_Date as they were.
        Select Case gintRbn2_Type
            Case 1
                gintS_Date = gintInS_Date
                gintE_Date = gintInS_Date
            Case 2
                gintS_Date = gobj日付管理.mintStart週日付
                gintE_Date = gobj日付管理.mintEnd週日付
            Case 3
                gintS_Date = gobj日付管理.mintStart月日付
                gintE_Date = gobj日付管理.mintEnd月日付
            Case 4
                gintS_Date = gobj日付管理.mintStart２半日付
                gintE_Date = gobj日付管理.mintEnd２半日付
            Case 5
                gintS_Date = gobj日付管理.mintStart年日付
                gintE_Date = gobj日付管理.mintEnd年日付
            Case 6
                gintS_Date = gintInS_Date
                gintE_Date = gintInE_Date
        End Select
        ' The chosen range is kept in gintTS_Date and gintTE_Date, because the weekly loop below
        ' overwrites gintS_Date and gintE_Date on every pass.
        gintTS_Date = gintS_Date
        gintTE_Date = gintE_Date

        'プログレスバー進捗度設定
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        blnRET = FncStdUriage_Get()
        ' Nothing sold: the empty item list below would keep every item, so go straight to the end.
        If blnRET = True AndAlso gdtbHinban.Rows.Count = 0 Then GoTo Fncデータ取得実行_Sort

        '****************************************************************************
        '-->SK5103共通部分
        '-->FncStdUriage_Get()でgdtbMAINSUbにデータ出力が無いとエラー
        'FncHINBAN_ReComp() はサブ合計と売上日計の時には不要
        '****************************************************************************
        'プログレスバー進捗度設定
        If blnRET = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            ' Ranking and trimming happen before the product master step, so that step and the
            ' inventory-date step only see the items kept.
            blnRET = FncHINBAN_ReComp()
        End If

        'ここで参照データの取得
        '基本データに指定されたデータを取ったあと
        If blnRET = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            ' A False here fails the run without running the inventory-date step.
            If FncHinban_Syohn_Get() Then
                '****************************************************************************
                '-->SK5103共通部分
                '-->追加処理２
                '-->FncHinban_Syohn_Get()で仕入先や品番を限定する場合にデータが無くなる可能性があるので
                'このプロシージャーを上に持ってくる
                '****************************************************************************
                'SUBモードでは棚卸日の設定は無し
                blnRET = FncTANAKAN_New_Set()
            Else
                blnRET = False
            End If
        End If
        '****************************************************************************
        '-->SK5103共通部分
        '****************************************************************************
        If blnRET = True Then
            'プログレスバー進捗度設定
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            ' gdtbMain is built before SSDATE is copied, because the copy looks rows up in
            ' gdtbMain by key.
            blnRET = FncgdtbMain_Set()
            If blnRET Then
                blnRET = FncdtbSUB_To_dtbmain_SSDATE()
            End If
        End If

        If blnRET = True Then
            Select Case gintRbn2_Type
                Case 6
                    ' The base date is the To date for the free range and the From date otherwise,
                    ' which matches how the period was picked above.
                    int基準日 = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                Case Else
                    int基準日 = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
            End Select

            With gFrm集計明細
                ' There are four passes, one per week going back from the base date. intID 0 to 3
                ' shift it by 0, 7, 14 and 21 days, and the week containing each shifted day
                ' becomes the date filter. Results merge into slots intID+1, so slots 1 to 4.
                For intID = 0 To 3
                    '集計処理
                    'プログレスバー進捗度設定
                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6 + intID
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    ' Formatting the yyyyMMdd integer as 0000/00/00 inserts the slashes so CDate
                    ' can parse it, and AddDays with a negative count steps back whole weeks.
                    dtmDate_w = CDate(Format(int基準日, "0000/00/00")).AddDays(intID * 7 * -1)
                    gobj日付管理.mintStartDate = CInt(Format(dtmDate_w, "yyyyMMdd"))
                    gobj日付管理.mintEndDate = CInt(Format(dtmDate_w, "yyyyMMdd"))
                    '取得期間範囲
                    gobj日付管理.Fnc日付範囲取得()
                    gobj日付管理.Fnc年月範囲取得()
                    gintS_Date = gobj日付管理.mintStart週日付
                    gintE_Date = gobj日付管理.mintEnd週日付

                    ' subPara_new comes first on every pass, and then the same five parameters get
                    ' grouping positions 0 to 4.
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 1
                    .gblnFrmDisp = True
                    .gintTanaDate = 0
                    .gblnTanaJanFlag = True
                    .gPara基本(6).intGroup = 0
                    .gPara基本(8).intGroup = 1
                    .gPara基本(26).intGroup = 2
                    .gPara基本(27).intGroup = 3
                    .gPara基本(28).intGroup = 4
                    ' Only the first week adds parameter 10 as grouping position 5.
                    If intID = 0 Then
                        .gPara基本(10).intGroup = 5
                    End If
                    .gPara基本(1).lngFrom = gintS_Date
                    .gPara基本(1).lngTo = gintE_Date
                    .gPara基本(1).blnWhereFlag = True

                    .gPara取得(51).blnGetFlag = True

                    '基本情報
                    .gPara明細(1).blnGetFlag = True
                    .ShowDialog()
                    ' A cancelled dialog stops the loop and fails the run. An empty result is not
                    ' an error and just adds nothing for that week.
                    If .gblnCancel = False Then
                        If .gudtOutTable_1.Rows.Count <> 0 Then
                            'mFrm集計明細で取得した情報を変換
                            blnRET = FncdtbTable_To_dtbMain_Syori(intID + 1)
                            If blnRET = False Then Exit For
                        End If
                    Else
                        blnRET = False
                        Exit For
                    End If
                Next
            End With
        End If

        If blnRET = True Then
            'プログレスバー進捗度設定
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 10
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            'SUB締め返品より仕入返品を引く
            With gFrm集計明細
                ' This pass covers the base day only, with the date where flag off. Fetch items 1
                ' and 7 to 10 are totalled with weight 1 and item 11 with -1, which is how the
                ' heading comment's subtraction is carried out. The result merges into slot 5.
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 1
                .gblnFrmDisp = True
                .gintTanaDate = 0
                .gblnTanaJanFlag = True
                '伝票より取得データヒント設定 
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
                .gPara基本(6).intGroup = 0
                .gPara基本(8).intGroup = 1
                .gPara基本(26).intGroup = 2
                .gPara基本(27).intGroup = 3
                .gPara基本(28).intGroup = 4

                Select Case gintRbn2_Type
                    Case 6
                        .gPara基本(1).lngFrom = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                        .gPara基本(1).lngTo = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                    Case Else
                        .gPara基本(1).lngFrom = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                        .gPara基本(1).lngTo = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                End Select
                .gPara基本(1).blnWhereFlag = False

                .gPara取得(1).blnGetFlag = True
                .gPara取得(1).intTotal41 = 1
                .gPara取得(7).blnGetFlag = True
                .gPara取得(7).intTotal41 = 1
                .gPara取得(8).blnGetFlag = True
                .gPara取得(8).intTotal41 = 1
                .gPara取得(9).blnGetFlag = True
                .gPara取得(9).intTotal41 = 1
                .gPara取得(10).blnGetFlag = True
                .gPara取得(10).intTotal41 = 1
                .gPara取得(11).blnGetFlag = True
                .gPara取得(11).intTotal41 = -1
                .gPara取得(41).blnGetFlag = True

                '基本情報
                .gPara明細(1).blnGetFlag = True

                .ShowDialog()
                If .gblnCancel = False Then
                    If .gudtOutTable_1.Rows.Count <> 0 Then
                        'mFrm集計明細で取得した情報を変換
                        blnRET = FncdtbTable_To_dtbMain_Syori(5)
                    End If
                Else
                    blnRET = False
                End If
            End With
        End If
        If blnRET = True Then
            'プログレスバー進捗度設定
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 11
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            '-->合計（SSDATE)
            With gFrm集計明細
                ' This is the cumulative pass. The date filter runs from 0 to the base date, so
                ' everything up to and including that day is summed under fetch item 53 and merged
                ' into slot 6.
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 1
                .gblnFrmDisp = True
                .gintTanaDate = 0
                .gblnTanaJanFlag = True

                .gPara基本(6).intGroup = 0
                .gPara基本(8).intGroup = 1
                .gPara基本(26).intGroup = 2
                .gPara基本(27).intGroup = 3
                .gPara基本(28).intGroup = 4

                Select Case gintRbn2_Type
                    Case 6
                        .gPara基本(1).lngFrom = 0
                        .gPara基本(1).lngTo = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                    Case Else
                        .gPara基本(1).lngFrom = 0
                        .gPara基本(1).lngTo = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                End Select

                .gPara基本(1).blnWhereFlag = True

                .gPara取得(53).blnGetFlag = True

                '基本情報
                .gPara明細(1).blnGetFlag = True

                .ShowDialog()
                If .gblnCancel = False Then
                    If .gudtOutTable_1.Rows.Count <> 0 Then
                        'mFrm集計明細で取得した情報を変換
                        blnRET = FncdtbTable_To_dtbMain_Syori(6)
                    End If
                Else
                    blnRET = False
                End If
            End With
        End If

' Reached both after the normal chain and by the jump when nothing was sold, and blnRET keeps
' whatever the steps left in it.
Fncデータ取得実行_Sort:
        'プログレスバー進捗度設定
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 12
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        '-->金額によるソート並べ替え
        '   仕入先で比較する
        If gintRbn1_Type = 1 Then
            strSortAdd = "SUB , URKEI DESC , KOSU DESC  ,1KOSU DESC "
        Else
            strSortAdd = "SUB , KOSU DESC  , URKEI DESC ,1KOSU DESC "
        End If
        ' The view sorts, and its rows are imported in view order into an empty Clone that
        ' replaces gdtbMain, so code that reads Rows by index sees the sorted order. Clone copies
        ' the schema, including the primary key that Rows.Find relies on.
        dtv売上データ = gdtbMain.DefaultView
        dtbSort = gdtbMain.Clone
        dtv売上データ.Sort = strSortAdd
        For Each drv売上データ In dtv売上データ
            dtbSort.ImportRow(drv売上データ.Row)
        Next
        gdtbMain.Clear()
        gdtbMain = dtbSort

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

        Fncデータ取得実行 = blnRET
    End Function


    ''' <summary>
    ''' Sorts gdtbHinban by the report's ranking keys and numbers the rows 1, 2, 3 in LANK,
    ''' restarting at each new SUB. It then drops rows ranked above gintMax and removes from gdtbSub
    ''' every SUB and HINBAN pair no longer in gdtbHinban. It always returns True.
    ''' </summary>
    Private Function FncHINBAN_ReComp() As Boolean
        Dim blnRET As Boolean = True
        Dim drwExistSubHinban As System.Data.DataRow
        Dim intComp As Integer = 0
        Dim intLank As Integer
        Dim ii As Integer
        Dim strsort As String
        Dim hinbandtvw As DataView
        Dim ArrKeys(1) As Object
        Dim hinbandtb As DataTable
        Dim hinbandrow As DataRowView
        Dim sub_dr As DataRow

        ' This must rank on the same keys as the final sort in Fncデータ取得実行, apart from the last
        ' tie-breaker.
        If gintRbn1_Type = 1 Then
            strsort = " SUB , URKEI DESC , KOSU DESC "
        Else
            strsort = " SUB , KOSU DESC  , URKEI DESC "
        End If

        hinbandtvw = gdtbHinban.DefaultView
        hinbandtb = gdtbHinban.Clone
        hinbandtvw.Sort = strsort
        For Each hinbandrow In hinbandtvw
            hinbandtb.ImportRow(hinbandrow.Row)
        Next
        ' Replacing the table with the sorted clone is what lets the index-based loop below walk
        ' the rows in ranking order.
        gdtbHinban.Clear()
        gdtbHinban = hinbandtb


        '品番
        intComp = -1
        ' intComp starts at -1, so the first row opens a new group. For example, with gintMax 2
        ' and SUB values 1, 1, 1, 2, LANK becomes 1, 2, 3, 1 and the third row is removed.
        For ii = 0 To gdtbHinban.Rows.Count - 1
            drwExistSubHinban = gdtbHinban.Rows(ii)
            If intComp <> CInt(drwExistSubHinban.Item("SUB")) Then
                intLank = 1
            Else
                intLank = intLank + 1
            End If
            drwExistSubHinban.Item("LANK") = intLank
            intComp = CInt(drwExistSubHinban.Item("SUB"))
        Next
        ' Both removal loops walk backwards so that deleting a row does not shift the indexes
        ' still to be visited.
        For ii = gdtbHinban.Rows.Count - 1 To 0 Step -1
            drwExistSubHinban = gdtbHinban.Rows(ii)
            If CInt(drwExistSubHinban.Item("LANK")) > gintMax Then
                gdtbHinban.Rows.Remove(drwExistSubHinban)
            End If
        Next

        'サブ品番振り分けテーブルにないものは消す。
        '消さないと数量がUSERが入力した数だけになってしまう。
        'その時指定するサブ品番が存在しない場合があるため。
        For ii = gdtbSub.Rows.Count - 1 To 0 Step -1
            sub_dr = gdtbSub.Rows(ii)
            ArrKeys(0) = CInt(sub_dr.Item("SUB"))
            ArrKeys(1) = CStr(sub_dr.Item("HINBAN"))
            ' Rows.Find with two values needs gdtbHinban to have a two-column primary key in SUB,
            ' HINBAN order; the Clone above carries that key over.
            drwExistSubHinban = gdtbHinban.Rows.Find(ArrKeys)
            If drwExistSubHinban Is Nothing Then
                gdtbSub.Rows.Remove(sub_dr)
            End If
        Next

        FncHINBAN_ReComp = blnRET
    End Function

    '''///***************************************************************************************
    ''' <summary>
    ''' 機能      : 商品マスターより規格・サイズ・色名称を取り出す
    ''' </summary>
    ''' <returns>True  = データ取得ＯＫ</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''</history>
    '''///***************************************************************************************
    Private Function FncHinban_Syohn_Get() As Boolean
        ' Runs one dialog query grouped by parameters 3 and 10, with the store and item ranges
        ' copied in after the reset and before the dialog opens. A non-empty result is passed to
        ' FncHinbanSyohn_To_dtbSUB. A cancel or a failed conversion returns False, and an empty
        ' result returns True.
        Dim blnRET As Boolean

        blnRET = True
        '集計処理
        With gFrm集計明細

            .subPara_new()
            .gintDataTableNo = 1
            ' gintBaraType is 0 here, while every other dialog call in this file uses 1.
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gParaヒント(0).strHinto = " /*+ INDEX(syohn syohn_idx_4) */ "

            .gPara基本(3).intGroup = 0
            .gPara基本(10).intGroup = 1

            .gPara取得(68).blnGetFlag = True
            .gPara明細(1).blnGetFlag = True
            .gPara明細(15).blnGetFlag = True
            .gPara明細(18).blnGetFlag = True
            .gPara明細(19).blnGetFlag = True

            '店舗範囲(Fromを1、Toを2）
            Call sub店舗_範囲_To_集計()
            '品番範囲(Fromを1、Toを2）
            Call sub品番_範囲_To_集計()

            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    'mFrm集計明細で取得した情報を変換
                    If FncHinbanSyohn_To_dtbSUB() = True Then
                        '中身無し
                    Else
                        blnRET = False
                    End If
                End If
            Else
                blnRET = False
            End If
        End With

        FncHinban_Syohn_Get = blnRET
    End Function


    ''' <summary>
    ''' For each gdtbSub row, finds the gdtbMain row with the same SUB and HINBAN and keeps the
    ''' smallest non-zero SSDATE, and pairs with no main row are skipped. For example, a main value
    ''' of 0 with sub values 300, then 250, then 0 becomes 300, then 250, and stays 250. It always
    ''' returns True.
    ''' </summary>
    Private Function FncdtbSUB_To_dtbmain_SSDATE() As Boolean
        Dim blnRET As Boolean = True
        Dim intRowCnt As Integer
        Dim subkey(1) As Object
        Dim drv売上データ As DataRow
        Dim drvサブデータ As DataRow

        For intRowCnt = 0 To gdtbSub.Rows.Count - 1
            drvサブデータ = gdtbSub.Rows(intRowCnt)
            subkey(0) = CInt(drvサブデータ.Item("SUB"))
            subkey(1) = CStr(drvサブデータ.Item("HINBAN"))
            ' Find with two values needs gdtbMain's primary key to be SUB then HINBAN, and the
            ' values are converted to match those column types.
            drv売上データ = gdtbMain.Rows.Find(subkey)
            If drv売上データ Is Nothing Then
            Else
                If CInt(drv売上データ.Item("SSDATE")) = 0 Then
                    drv売上データ.Item("SSDATE") = CInt(drvサブデータ.Item("SSDATE"))
                Else
                    If CInt(drv売上データ.Item("SSDATE")) > CInt(drvサブデータ.Item("SSDATE")) AndAlso CInt(drvサブデータ.Item("SSDATE")) <> 0 Then
                        drv売上データ.Item("SSDATE") = CInt(drvサブデータ.Item("SSDATE"))
                    End If
                End If
            End If
        Next

        Return blnRET
    End Function
    '棚卸日の設定を行う
    Private Function FncTANAKAN_New_Set() As Boolean
        ' Passes the company, store and terminal settings to mclsTANAKAN_SUB and returns the
        ' result of fncTANAKAN_SK5997_SET on gdtbSub. That call runs after the ranking trim and
        ' the product master step.
        Dim objclsTanakanSub As New clsTANAKAN_SUB.mclsTANAKAN_SUB

        With objclsTanakanSub
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末
            Return .fncTANAKAN_SK5997_SET(gdtbSub)
        End With
    End Function

End Class
