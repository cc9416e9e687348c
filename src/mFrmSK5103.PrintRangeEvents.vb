' Turns split definition records into per-item, command and report-header settings, builds keyed
' code-to-name lookup tables, and drives the print-range form, the sales summary fetch and the CSV
' header export. On display, gFrmプリント範囲_Disp_New_Go fills default date ranges, sets gbln表示完了 and
' picks the first focus; gFrmプリント範囲_Got then builds each free-selection list on that control's
' first focus. FncStdUriage_Get configures gFrm集計明細, shows it modally, and moves its rows on only
' when it is not cancelled and rows came back. subＣＳＶ書出処理 sets file options on gobjCommDB, asks
' for a file, and on success writes the program line, the title row and then the items.
Imports System.Data.OracleClient

Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

#Region "クラス変数宣言"

#End Region

#Region "add and delete 20110905"

    ''' <summary>
    ''' Copies one split record into item slot intI. strData(0) is never read, so the array needs at
    ''' least 19 elements (0 to 18). Numeric fields get text through implicit conversion, so
    ''' non-numeric text raises an InvalidCastException.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = strData(2)
        gudt項目Data(intI).mintKey = strData(3)
        gudt項目Data(intI).mintPosX = strData(4)
        gudt項目Data(intI).mintPosY = strData(5)
        gudt項目Data(intI).mintIndex = strData(6)
        gudt項目Data(intI).mintTabStop = strData(7)
        gudt項目Data(intI).mintHome = strData(8)
        gudt項目Data(intI).mintOrder = strData(9)
        gudt項目Data(intI).mintNoteFlag = strData(10)
        gudt項目Data(intI).mstrNoteContents = strData(11)
        ' The text-output flag is read from field 12 only for printable items; any other item has
        ' it forced to 0, whatever the record holds.
        If gudt項目Data(intI).mintFlag = 1 Then    '項目印字できる時
            gudt項目Data(intI).mintToTxtFlag = strData(12)
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If
        ' The product-number item keeps its initial range as text, with the To value trimmed.
        ' Every other item stores its range as numbers.
        If intI = C_品番 Then
            gudt項目Data(intI).mstrInitFrom = strData(13)
            gudt項目Data(intI).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(intI).mlngInitFrom = strData(13)
            gudt項目Data(intI).mlngInitTo = strData(14)
        End If
        gudt項目Data(intI).mintNnsMaxByte = strData(15)
        gudt項目Data(intI).mintCopyFlag = strData(16)
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' Command texts fill entries 1 to 5 from array elements 0 to 4. With three elements only
    ''' entries 1 to 3 are set and 4 to 5 keep their earlier values. Elements past index 4 fall
    ''' through the Select and are ignored.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Copies header names 1 to 30 from elements 1 to 30 into header slot intI. Element 0 is
    ''' skipped, so at least 31 elements are needed.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub

    ''' <summary>
    ''' Builds all five name tables. Each loader adds columns to its table, and adding a column name
    ''' the table already has throws a DuplicateNameException, so this must run only once per set of
    ''' table instances.
    ''' </summary>
    Private Sub SubMaster_NM_Set()
        Call subGetBumonNM()        '文字コード追加のため 20120731
        Call subGetMakerNM()        '文字コード追加のため 20120731
        Call subGetColorNM()        '文字コード追加のため 20120731
        Call subGetsizeNM()         '文字コード追加のため 20120731
        Call subGetkikakNM()        '文字コード追加のため 20120731
    End Sub
    Private Sub subGetBumonNM()
        Dim objDataColumn(0) As DataColumn
        ' CD is declared before it becomes the primary key, so name lookups by code use the
        ' DataTable key index and a duplicate code is rejected when rows are added.
        objDataColumn(0) = gdtbBumon.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbBumon.PrimaryKey = objDataColumn
        gdtbBumon.Columns.Add("NM", Type.GetType("System.String"))

        With gobjBumon
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With
    End Sub
    Private Sub subGetMakerNM()
        Dim objDataColumn(0) As DataColumn
        objDataColumn(0) = gdtbMaker.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbMaker.PrimaryKey = objDataColumn
        gdtbMaker.Columns.Add("NM", Type.GetType("System.String"))

        With gobjMaker
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbMaker)
        End With
    End Sub
    Private Sub subGetColorNM()
        Dim objDataColumn(0) As DataColumn
        objDataColumn(0) = gdtbcolor.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbcolor.PrimaryKey = objDataColumn
        gdtbcolor.Columns.Add("NM", Type.GetType("System.String"))

        ' Colour and size share gobjSName and differ only by mintMain (8 here, 6 for size). Each
        ' loader sets mintMain just before its own call, so the two can run in either order.
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 8
            .fncSNAME_DataTable_Get_NM(gdtbcolor)
        End With
    End Sub
    Private Sub subGetsizeNM()
        Dim objDataColumn(0) As DataColumn
        objDataColumn(0) = gdtbsize.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbsize.PrimaryKey = objDataColumn
        gdtbsize.Columns.Add("NM", Type.GetType("System.String"))

        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 6
            .fncSNAME_DataTable_Get_NM(gdtbsize)
        End With
    End Sub
    Private Sub subGetkikakNM()
        ' The standard-name table is keyed on the three integer columns together, so a single code
        ' is not unique here. A name is found only with department, code and sub-code all given.
        Dim objDataColumn(2) As DataColumn
        objDataColumn(0) = gdtbKikak.Columns.Add("BUMON", Type.GetType("System.Int32"))
        objDataColumn(1) = gdtbKikak.Columns.Add("KIKAKCD", Type.GetType("System.Int32"))
        objDataColumn(2) = gdtbKikak.Columns.Add("KIKAKMEIS", Type.GetType("System.Int32"))
        gdtbKikak.PrimaryKey = objDataColumn
        gdtbKikak.Columns.Add("NM", Type.GetType("System.String"))

        With gobjKikak
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbKikak)
        End With
    End Sub
#End Region

#Region "関数IN処理"
    '#######################
    '##　 Frmプリント範囲 ##
    '#######################
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

#End Region

#Region "関数LOAD処理"

    '#######################
    '##　 Frmプリント範囲 ##
    '#######################
    '---------------------------------------------------------------------------
    '   機能：印刷範囲フォームSHOWED処理
    '   引数：なし
    ' 　戻値：なし
    '   備考：沖縄仕様
    '　作成：20120312
    '---------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_ShownGo()

        ' Puts the report title into the form's header control before it is drawn, then starts
        ' input at the store range.
        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            Call .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()
        End With

    End Sub

    '---------------------------------------------------------------------------
    '   機能：印刷範囲フォームDISP_NEW処理
    '   引数：なし
    ' 　戻値：なし
    '   備考：
    '　作成：
    '---------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Disp_New_Go()

        ' Set before anything else, because gFrmプリント範囲_Got ignores every focus event until this
        ' flag is True.
        gbln表示完了 = True                                     '表示完了フラグセット

        With gobj日付管理
            ' Start and end are both gintSTART_Date, so the date manager derives the default range
            ' from one reference date. Format with "0000/00/00" turns an integer such as 20120312
            ' into 2012/03/12.
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            Call .Fnc日付範囲取得()
            Call .Fnc年月範囲取得()
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            ' The second date pair gets the same default range as the first.
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")

        End With

        With gFrmプリント範囲
            ' 99999 selects the all-stores case. There, focus goes to the store From box if the
            ' store item is printable; otherwise the store list is built at once and input starts
            ' at the dates. Any other value skips store entry and starts at the department.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(C_店舗).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt部門From.Focus()
            End If
        End With

    End Sub

    '---------------------------------------------------------------------------
    '   機能：入力データが変わった時のフォーカス処理
    '   引数：なし
    '   戻値：なし
    '   備考：
    '　作成：
    '---------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub

    '------------------------------------------------------------------------------------------------------
    '  機能：入力されたコントロールのチェック処理
    '  引数：コントロールインデックス
    ' 　戻値：なし
    '  備考：
    '  作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Guards calls that arrive after the form reference is gone. Otherwise it only resets the
        ' cancel-check flag.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            .mblnChk_Cancel = False
        End With
    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：ラジオボタン１処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：ラジオボタン２処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：ラジオボタン３処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：チェックボックス処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：チェックボックス処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------
    '　機能：フォーカス取得処理
    '　引数：なし
    ' 　戻値：なし
    '　備考：
    '　作成：
    '------------------------------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' Acts only after display has finished and only when focus moves to a control other than
        ' the last one recorded. Re-entering the same control does nothing.
        If gbln表示完了 AndAlso mintBakGot_e <> e Then
            ' The index is recorded for every control, including those with no case below. So 102,
            ' then another control, then 102 passes this test again, and the Free_Get flag stops
            ' the list being rebuilt.
            mintBakGot_e = e
            With gFrmプリント範囲
                Select Case e
                    ' The department, maker and season lists are built on the first focus of their
                    ' control (102, 104, 105). The matching flag then keeps the list from being
                    ' rebuilt on later focus.
                    Case 102
                        If mblnBumonFree_Get = False Then
                            .Sub部門自由選択()
                            mblnBumonFree_Get = True
                        End If

                    Case 104
                        If mblnMakerFree_Get = False Then
                            .Subメーカー自由選択()
                            mblnMakerFree_Get = True
                        End If
                    Case 105
                        If mblnKisetuFree_Get = False Then
                            .Sub季節自由選択()
                            mblnKisetuFree_Get = True
                        End If
                    Case Else
                End Select
            End With
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Always returns True, since nothing clears the value set here. Callers learn whether rows
    ''' were transferred only through the data that subdtbData_To_dtbSUB_URIAGE fills.
    ''' </summary>
    Private Function FncStdUriage_Get() As Boolean

        FncStdUriage_Get = True

        ' subPara_new must run first so earlier settings are cleared before this fetch's
        ' parameters are set.
        With gFrm集計明細
            '-------------------------------------------------------------------------------------------------
            '　基本項目の設定
            '-------------------------------------------------------------------------------------------------
            .subPara_new()                                          '初期化処理  20040321

            '↓------作成元(SK5102)で作成-----
            .gintDataTableNo = 1
            ' The values set here follow the settings noted for the source program SK5102.
            .gintBaraType = 1
            .gblnFrmDisp = True
            .gintTanaDate = 0 '棚有り状況の月度を設定（０＝＞書きかえ指定月度、１＝＞前月度（棚有り指定月度））
            '↑------------------------------

            Call sub集計明細_共通項目作成()

            'ヒント
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "

            'Group 
            '  `－－－:GBMAXINDEXNO=0
            '  商品一連№   GBMAXINDEXNO=1
            ' 明細取得順 0:商品一連順,1:商品№順 1
            ' 2:商品コード順（ソート取得対応） 02/10/29 
            'GBMAXINDEXNO() 明細[26] 
            .gPara基本(3).intGroup = 0
            '商品分類
            '   `－－－:GBMAXINDEXNO=0
            '　　097:GBMAXINDEXNO=1
            '  098:GBMAXINDEXNO=2
            '　099:GBMAXINDEXNO=3 '
            '   100:GBMAXINDEXNO=4    '
            .gPara基本(8).intGroup = 1
            '
            '  金種
            '  `－－－:GBMAXINDEXNO=0
            '　　不明:GBMAXINDEXNO=1
            '　　現金:GBMAXINDEXNO=2
            '　　小切手:GBMAXINDEXNO=3
            '　　手形:GBMAXINDEXNO=4
            .gPara基本(6).intGroup = 2
            '流通区分
            '   *　　　　　　　*:GBMAXINDEXNO=0
            '7　　7:GBMAXINDEXNO=1
            '2　　2:GBMAXINDEXNO=2
            '3　　3:GBMAXINDEXNO=3 '
            '4　　4:GBMAXINDEXNO=4    '
            .gPara基本(26).intGroup = 3
            '部門別商品(GINDEXNO=
            '`－－－:GBMAXINDEXNO=0
            '1　　1:GBMAXINDEXNO=1
            '3　　3:GBMAXINDEXNO=2
            '4　　4:GBMAXINDEXNO=3    '
            '2　　2:GBMAXINDEXNO=4    '
            '1　　1:GBMAXINDEXNO=5    '
            '3　　3:GBMAXINDEXNO=6    '
            '4　　4:GBMAXINDEXNO=7    '

            .gPara基本(10).intGroup = 4

            'ADD 04/10/14 START
            '開始年月度自由設定
            .gPara基本(1).lngFrom = gintS_Date '売上日付
            '終了年月度自由設定
            .gPara基本(1).lngTo = gintE_Date     '売上日付
            'ACC改修対応（16）----------------------------------------------------------------- END 2007.03.02
            'ADD E N D  04/10/14
            .gPara基本(1).blnWhereFlag = True

            ' Only these get flags are switched on here, so the dialog returns just the customer
            ' name and details 1, 2 and 4 beyond what sub集計明細_共通項目作成 sets.
            .gPara取得(51).blnGetFlag = True '得意先名取得

            .gPara明細(1).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True  'DELETE 廃止しない  04/10/29   
            .gPara明細(2).blnGetFlag = True  '分類名

            ' Runs modally; the cancel flag and the output table are read only after the dialog
            ' closes.
            .ShowDialog()

            ' Both exits jump to the label, so a cancel or an empty result skips the transfer and
            ' the function still returns True.
            If .gblnCancel = True Then GoTo FncStdUriage_Get_EXIT
            If .gudtOutTable_1.Rows.Count = 0 Then GoTo FncStdUriage_Get_EXIT

            Call subdtbData_To_dtbSUB_URIAGE()                  ''データ取得処理

FncStdUriage_Get_EXIT:

        End With

    End Function

#Region "CSV書出し処理"
    ''' <summary>
    ''' Shows message 26 first, then has gobjCommDB ask for the file using the title, path, name and
    ''' filter set below. What happens next depends on the status it returns.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        '------------------------------------------------------------------------------------------------------
        '  機能：ファイル名を入力してもらいCSV書込処理を行う
        '  引数：なし
        ' 　戻値：なし
        '  備考：
        '　作成：
        '------------------------------------------------------------------------------------------------------

        Dim strFile_Name As String
        ' Status 0 means a file was chosen, 1 means cancel, 2 means an existing file was picked,
        ' and any other value takes the message-20 path.
        Dim intCSV_Write_Status As Integer

        With gobjCommDB
            '①性質編集メッセージセット
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        ' The message is drawn before the file dialog opens, so it stays on screen while the user
        ' chooses a file.
        Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        '②「.mstrCSV_Write_Title」に必要な値を設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "ＣＳＶ書出し"

        '②－１　パスデータ取得
        If gintIniCSV_WRITE_Last = 1 Then '前回Path保存 1:ON
            ' With the keep-last-path setting at 1, the dialog opens at the folder used by the
            ' last successful export; otherwise it opens at the configured default folder.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        '②－２　ファイルデータ取得
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".csv"
        '②－３　コモンダイヤログフィルタ条件設定
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"

        ''②－４　フィルターチェック条件設定
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        '③「pfcCSV_Write_Main」を呼ぶ
        gobjCommDB.pfcCSV_Write_Main()

        strFile_Name = gobjCommDB.mstrCSV_Write_File_Name   'CSVファイル名取得
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status   'CSVファイルステータス

        '④戻ってきたstrFile_Nameがnothingでない場合
        If intCSV_Write_Status = 0 Then 'ファイル名が返ってきた場合 = 0
            ' Items are written only after the header lines succeed. If either step fails, the
            ' success message 27 is not shown and the last path is not updated.
            If fncCSV_Write_Head() Then
                If fncCSV_Write_Item() Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    'iniファイル書込
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intCSV_Write_Status = 1 Then 'キャンセル選択時 = 1
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intCSV_Write_Status = 2 Then '存在するファイル名選択時
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If

    End Sub

    ''' <summary>
    ''' Writes the program line and then the column title row. Returns True only if both writes
    ''' succeed; on failure message 20 is shown in a message box and False is returned.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        '------------------------------------------------------------------------------------------------------
        '  機能：CSV書き込み関数(ファイルヘッダー)
        '  引数：なし
        ' 　戻値：True（書き込み成功時) False(書き込み失敗時)
        '  備考：
        '　作成：
        '------------------------------------------------------------------------------------------------------

        Dim strHead_Write_Data As String
        ' The first line is the space-stripped title with the program ID in parentheses, ended by
        ' CrLf.
        strHead_Write_Data = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "(" + gstrPGMID + ")" + vbCrLf

        '①１行目にデータ書き込み
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead_Write_Data) = True Then
            '③２行目にタイトル書き込み
            If fncCSV_Write_Title() = True Then
                '④正常終了
                fncCSV_Write_Head = True
            Else
                'ErrorExit
                fncCSV_Write_Head = False
            End If
        Else
            'ErrorMsg
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            'ErrorExit
            fncCSV_Write_Head = False
        End If
    End Function

    ''' <summary>
    ''' Builds the column title row from report header slot C_ヘッダー2. Every name is followed by a
    ''' comma, so the row ends with a trailing comma.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        '------------------------------------------------------------------------------------------------------
        '  機能：CSV書き込み関数(ファイルヘッダー)
        '  引数：なし
        ' 　戻値：True（書き込み成功時) False(書き込み失敗時)
        '  備考：
        '　作成：
        '------------------------------------------------------------------------------------------------------

        Dim strTitle_Write_Data As String
        Dim intI, intFlgNO As Integer

        strTitle_Write_Data = ""

        intFlgNO = C_ヘッダー2
        ' The radio type sets the leading columns. Type 1 gives store, department, supplier; any
        ' other value gives supplier, department, store. The columns from maker onward are the
        ' same in both orders.
        If gintRbn3_Type = 1 Then
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm1 & ","       '店コード
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm2 & ","       '店名漢字
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm3 & ","       '部門
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm4 & ","       '部門名（部門部門名漢字）
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm5 & ","       '仕入先コード
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm6 & ","       '仕入先名漢字         
        Else
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm5 & ","       '仕入先コード
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm6 & ","       '仕入先名漢字         
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm3 & ","       '部門
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm4 & ","       '部門名（部門部門名漢字）
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm1 & ","       '店コード
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm2 & ","       '店名漢字
        End If
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm7 & ","       'メーカーコード
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm8 & ","       'メーカー名漢字
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm9 & ","       '品番コード
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm10 & ","      '品番名漢字
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm11 & ","      '単価
        ' The ten payment headers (names 12 to 21) repeat ten times with identical text, giving
        ' 100 columns. With 6 leading, 5 fixed and 2 trailing columns the row has 113 columns.
        For intI = 1 To 10
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm12 & ","      '手形合計
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm13 & ","      '各種券合計
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm14 & ","      '受取手形及び指定券
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm15 & ","      '当座預金
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm16 & ","      '振込
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm17 & ","      '売掛金相殺額（前受金相殺額）
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm18 & ","      '他社商品券
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm19 & ","      '値引額（ポイント値引き）カード値引き
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm20 & ","      '現金
            strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm21 & ","      '掛計
        Next
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm22 & ","      '合計
        strTitle_Write_Data = strTitle_Write_Data & gudt帳票ヘッダー項目Data(intFlgNO).mstrHeaderNm23 & ","      '現金％
        'タイトル行にデータ書き込み
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle_Write_Data) = True Then
            '合っている場合
            fncCSV_Write_Title = True
        Else
            'ErrorMsg
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            'ErrorExit
            fncCSV_Write_Title = False
        End If

    End Function

#End Region


End Class
