' Converts the print-range form's state into query conditions for the aggregation detail form.
' fnc実行条件チェック runs first: it stops with a displayed message when the range control reports an
' error, and otherwise copies the radio-button choices and the report row count into shared
' globals. sub集計明細_共通項目作成 then walks each item in turn. For every item whose gudt項目Data flag
' enables it, it writes a From/To filter into gFrm集計明細.gPara基本 at a fixed index. For flags 10 and
' 11 it instead calls a routine that copies the ticked entries of a selection form into a code
' list on gFrm集計明細. Results are passed through these shared forms and globals; only fnc実行条件チェック
' returns a value.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.OracleClient

Partial Public Class mFrmSK5103
    Inherits Form

    '## コントロール状態判定処理 ####################################
    Private Function fnc実行条件チェック() As Boolean

        ' Defaults to success; only the error branch below sets False, so every other path reports
        ' the conditions as usable.
        fnc実行条件チェック = True

        With gFrmプリント範囲
            '---------------------------------
            '   CntFPでエラー発生
            '---------------------------------
            If .mblnERR_On = True Then

                ' FncGET_MSG(17, 17) fills mstrMsg_1; when it returns False the control keeps
                ' whatever message it already held, and the display below still happens.
                If gobjCommDB.FncGET_MSG(17, 17) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If

                .CntFP.cntsubFP_Disp(5) ' PG跳ねる(青囲み)

                ' The function leaves before any global is written, so gintRbn1_Type,
                ' gintRbn2_Type, gintRbn3_Type and gintMax keep their values from an earlier call.
                fnc実行条件チェック = False
                Exit Function
            End If

            '項目許容区画解釈

            'Rbn1(Type)があったらどっちか
            If .rbn1_1.Checked = True Then
                ' Anything other than rbn1_1 counts as 2, including the case where no button in
                ' the group is checked.
                gintRbn1_Type = 1
            Else
                gintRbn1_Type = 2
            End If

            'Rbn2(Type)があったらどっちか
            If .rbn2_1.Checked = True Then
                ' Buttons are tested in order 1 to 6 and the first checked one wins; 9 is stored
                ' when none of the six is checked.
                gintRbn2_Type = 1
            ElseIf .rbn2_2.Checked = True Then
                gintRbn2_Type = 2
            ElseIf .rbn2_3.Checked = True Then
                gintRbn2_Type = 3
            ElseIf .rbn2_4.Checked = True Then
                gintRbn2_Type = 4
            ElseIf .rbn2_5.Checked = True Then
                gintRbn2_Type = 5
            ElseIf .rbn2_6.Checked = True Then
                gintRbn2_Type = 6
            Else
                gintRbn2_Type = 9
            End If

            'Rbn3(Type)
            If .rbn3_1.Checked = True Then
                ' Same two-way rule as rbn1: only rbn3_1 gives 1, every other state gives 2.
                gintRbn3_Type = 1
            Else
                gintRbn3_Type = 2
            End If

            'レポート行,列(数値用)

            gintMax = CInt(.txtレポートFrom.Text) 'レポート行数とも

        End With

    End Function

    '## 集計明細データの収納処理・共通項目　####################################
    Private Sub sub集計明細_共通項目作成()

        ' Every item below follows one pattern: a From of 0 with a To at or above the item's
        ' maximum means all values and adds no filter; otherwise blnWhereFlag is set and the range
        ' is copied. With mintToTxtFlag 1 the range is From to To; with any other value only From
        ' is used for both ends, e.g. From 12, To 30 gives 12–30 or 12–12.
        With gFrm集計明細


            '項目：店舗
            If gudt項目Data(C_店舗).mintFlag <> 0 Then

                ' 99999 lets the operator choose stores; any other value pins both ends of index 3
                ' to that store and ignores the form's store fields entirely.
                If gintIni処理店舗 = 99999 Then

                    ' Flags 10 and 11 switch from a numeric range to the list of stores ticked on
                    ' the store selection form.
                    If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()

                    Else

                        ' The full range 0 to 99999 or above switches the store filter off; store
                        ' is the only item here that writes False explicitly, the others simply
                        ' leave their entry untouched.
                        If (CLng(gFrmプリント範囲.txt店舗From.Text) = 0) And (CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999) Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If

                    End If

                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If

            End If

            '項目：大分類
            If gudt項目Data(C_大分).mintFlag = 1 Then

                ' Only a flag of exactly 1 enables this item, whereas store, department, supplier,
                ' maker and season accept any nonzero flag.
                If (CLng(gFrmプリント範囲.txt大分類From.Text) = 0) And (CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999) Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    ' Index 4 holds the major-class range; mintToTxtFlag decides whether the To
                    ' box is read at all.
                    If gudt項目Data(C_大分).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If

            End If

            '項目：分類
            If gudt項目Data(C_分類).mintFlag = 1 Then

                If (CLng(gFrmプリント範囲.txt分類From.Text) = 0) And (CLng(gFrmプリント範囲.txt分類To.Text) >= 9999) Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(C_分類).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If

            End If

            '項目：部門
            If gudt項目Data(C_部門).mintFlag <> 0 Then

                ' Department follows the store rules without the initial-store check; flags 10 and
                ' 11 take the ticked list, other nonzero flags use index 6.
                If gudt項目Data(C_部門).mintFlag = 10 Or gudt項目Data(C_部門).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()

                Else


                    If (CLng(gFrmプリント範囲.txt部門From.Text) = 0) And (CLng(gFrmプリント範囲.txt部門To.Text) >= 9999) Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(C_部門).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If

                    End If

                End If

            End If


            '項目：仕入先
            If gudt項目Data(C_仕入先).mintFlag <> 0 Then

                ' Supplier codes use 999999 as the all-values bound and index 7; flags 10 and 11
                ' go to the supplier list routine.
                If gudt項目Data(C_仕入先).mintFlag = 10 Or gudt項目Data(C_仕入先).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()

                Else


                    If (CLng(gFrmプリント範囲.txt仕入先From.Text) = 0) And (CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999) Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(C_仕入先).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If

                    End If

                End If

            End If


            '項目：メーカー
            If gudt項目Data(C_メーカー).mintFlag <> 0 Then

                ' Maker codes use 999999999 as the all-values bound and index 8; flags 10 and 11
                ' go to the maker list routine.
                If gudt項目Data(C_メーカー).mintFlag = 10 Or gudt項目Data(C_メーカー).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()

                Else

                    If (CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0) And (CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999) Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(C_メーカー).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If

                End If

            End If

            '項目：クラス
            If gudt項目Data(C_クラス).mintFlag = 1 Then

                ' Class uses index 9 and needs a flag of exactly 1.
                If (CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0) And (CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999) Then

                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(C_クラス).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If

                End If

            End If


            '項目：商品(得意先商品/標準商品)
            If gudt項目Data(C_商品).mintFlag <> 0 Then

                ' The 13-digit bound fits easily in Long, whose range reaches about 9.2 × 10^18,
                ' so CLng does not overflow here.
                If (CLng(gFrmプリント範囲.txt商品From.Text) = 0) And (CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999) Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(C_商品).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If

            End If

            '項目：担当者
            If gudt項目Data(C_担当者).mintFlag = 1 Then

                ' Staff uses index 11 with the same 13-digit all-values bound as products.
                If (CLng(gFrmプリント範囲.txt担当者From.Text) = 0) And (CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999) Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(C_担当者).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If

                End If

            End If

            '項目：得意先
            If gudt項目Data(C_得意先).mintFlag = 1 Then

                ' Customer uses index 12 with the same 13-digit bound.
                If (CLng(gFrmプリント範囲.txt得意先From.Text) = 0) And (CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999) Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(C_得意先).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If

                End If

            End If

            '項目：委託(入荷区分)
            If gudt項目Data(C_委託).mintFlag = 1 Then

                ' Consignment uses index 19.
                If (CLng(gFrmプリント範囲.txt委託From.Text) = 0) And (CLng(gFrmプリント範囲.txt委託To.Text) = 999999999) Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    If gudt項目Data(C_委託).mintToTxtFlag = 1 Then
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                    Else
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                    End If
                End If

            End If

            '項目：レジ
            If gudt項目Data(C_レジ).mintFlag = 1 Then

                ' Register uses index 20 with 9999 as the all-values bound.
                If (CLng(gFrmプリント範囲.txtレジFrom.Text) = 0) And (CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999) Then

                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(C_レジ).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If

                End If

            End If


            '項目：品番
            If gudt項目Data(C_品番).mintFlag = 1 Then

                ' Part numbers are text, so the test compares strings; From is trimmed only for
                ' this test and is stored as typed.
                If (gFrmプリント範囲.txt品番From.Text.Trim = "") And (gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz") Then
                Else
                    ' Index 26 only carries the flag; the range itself goes into gstrHINBANFrom
                    ' and gstrHINBANTo, not lngFrom/lngTo.
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(C_品番).mintToTxtFlag = 1 Then

                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text

                    End If

                End If

            End If


            '項目：色
            If gudt項目Data(C_カラー).mintFlag = 1 Then

                ' Colour uses index 27 with 999 as the all-values bound.
                If (CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0) And (CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999) Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(C_カラー).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            '項目：サイズ 
            If gudt項目Data(C_サイズ).mintFlag = 1 Then

                ' Size uses index 28 with the same 999 bound as colour.
                If (CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0) And (CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999) Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(C_サイズ).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If

            '項目：季節
            If gudt項目Data(C_季節).mintFlag <> 0 Then

                ' Season uses index 29; like department, flags 10 and 11 take a ticked list
                ' instead of the numeric range.
                If gudt項目Data(C_季節).mintFlag = 10 Or gudt項目Data(C_季節).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()

                Else

                    If (CLng(gFrmプリント範囲.txt季節From.Text) = 0) And (CLng(gFrmプリント範囲.txt季節To.Text) >= 999) Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(C_季節).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If

                    End If

                End If

            End If

        End With

    End Sub

#Region "項目範囲からデータの一覧を取得　-共通-"

    '項目：店舗
    Private Sub sub店舗_範囲_To_集計()

        'gFrmプリント範囲からデータの一覧を取得

        Dim intCnt_Max As Integer  '最大メニュー数
        Dim inti As Integer         '汎用カウンタ

        Dim intCnt As Integer        'カウンタ

        ' The selection form's count bounds the loop; a count of 0 skips it and leaves an empty
        ' list.
        intCnt_Max = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max   '最大数

        '選択されたメニュー数を調べる（指定ないとき=0）

        With gFrm集計明細
            '初期化
            intCnt = -1

            ' The filter is switched on even if nothing ends up ticked, in which case the list is
            ' empty and the count is 0.
            .gPara基本(3).blnWhereFlag = True
            ' An upper bound of -1 gives a zero-length array, dropping any earlier selection so
            ' ReDim Preserve can grow it from nothing.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For inti = 0 To intCnt_Max - 1

                ' Only ticked entries are copied, in their order on the selection form.
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(inti).blnTSEL = True Then

                    intCnt = intCnt + 1
                    ' Keeps the count equal to the array length: with ticks at positions 1 and 3
                    ' of 5, the array ends with two codes and the count is 2.
                    .mintTENPO_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtTENPO_SET(intCnt)
                    ' Only the code is copied from the selection entry, not the whole record.
                    .mudtTENPO_SET(intCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(inti).intCd     '成果物を取得

                End If

            Next inti

        End With

    End Sub

    '項目：部門
    Private Sub sub部門_範囲_To_集計()

        'gFrmプリント範囲からデータの一覧を取得

        Dim intCnt_Max As Integer  '最大メニュー数
        Dim inti As Integer         '汎用カウンタ

        Dim intCnt As Integer        'カウンタ

        ' Same scheme as the store list, driven by the department selection form's count.
        intCnt_Max = gFrmプリント範囲.gFrm部門選択.mintBumon_Max   '最大数

        '選択されたメニュー数を調べる（指定ないとき=0）

        With gFrm集計明細
            '初期化
            intCnt = -1

            ' Index 6 is switched on and the previous department list and count are cleared before
            ' collecting.
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True


            For inti = 0 To intCnt_Max - 1

                ' Only entries with blnBSEL set are appended, in their order on the selection
                ' form.
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(inti).blnBSEL = True Then

                    intCnt = intCnt + 1
                    ' The count tracks the array length, so an empty selection leaves it at 0.
                    .mintBUMON_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtBUMON_SET(intCnt)
                    .mudtBUMON_SET(intCnt) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(inti).intCd     '成果物を取得

                End If

            Next inti

        End With

    End Sub

#End Region

End Class
