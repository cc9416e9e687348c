' Accumulates per-item quantity rows for the form's result tables and builds per-store item work
' rows. subRowData_Syori turns one source row into a grouping key plus hinban, color and size, and
' hands the one quantity it carries to subMain_Update. The key is either a department/spec code or
' a maker code, depending on gintRbn3_Type. subMain_Update adds that quantity to the item's totals
' in gdtbMain and to one of ten color/size slot columns, with slot ownership tracked in
' gdtbMAINSub. FncTANAKAN_Zaiko_Siire_Set and FncHinbanSyohn_To_dtbSUB each clear gdtbSub and
' refill it from gFrm集計明細.gudtOutTable_1, while FncHINBAN_KIKAKCD1_Get caches KIKAKCD1 lookups in
' gdtbHinban_MF so each maker/hinban pair is fetched once.
Partial Public Class mFrmSK5103
    Inherits Form

#Region "メイン更新 データセットへ値設定"

    ''' <summary>
    ''' Merges one source row into gdtbMain, with intType picking which quantity the row carries: 1
    ''' to 4 read URIALL_KOSU into the matching period field, 5 reads TOT1_KOSU and 6 reads
    ''' SIRALL_KOSU. Any other value leaves every quantity at zero but still creates the rows and
    ''' claims a color/size slot. gItemData is shared state that subMain_Update reads, so it must be
    ''' filled here before that call.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)
        Dim PA() As Object
        Dim intBUMON As Integer
        Dim intKIKAKCD1 As Integer
        Dim drFIND As DataRow

        ' Two-part key for gdtbMain.Rows.Find, SUB then HINBAN, which must follow the table's
        ' primary key order.
        ReDim PA(1)
        intBUMON = 0
        intKIKAKCD1 = 0

        ' In department mode the SUB key packs the department into the thousands: GBUMON 12 with
        ' KIKAKCD1 34 gives 12 * 1000 + 34 = 12034. BUMON_M and BUMON_S keep the two parts; in
        ' maker mode both stay 0.
        If gintRbn3_Type = 1 Then
            intBUMON = dROW.Item("GBUMON")
            intKIKAKCD1 = FncHINBAN_KIKAKCD1_Get(dROW.Item("GMAKER"), dROW.Item("GHINBAN"))
            gItemData.intSub = (intBUMON * 1000) + intKIKAKCD1
        Else
            'メーカーキーをセット
            gItemData.intSub = dROW.Item("GMAKER")
        End If

        'ヒット用キーの設定
        gItemData.strHinban = CStr(dROW.Item("GHINBAN")).Trim
        gItemData.intColor = dROW.Item("GCOLOR")
        gItemData.intSize = dROW.Item("GSIZE")

        PA(0) = gItemData.intSub
        PA(1) = gItemData.strHinban
        '初期化
        gItemData.decZKosu = 0
        ' All six quantity fields are reset on every call because gItemData persists between rows
        ' and subMain_Update adds all six, so a value left from the previous row would be added
        ' again.
        gItemData.dec1Kosu = 0
        gItemData.dec2Kosu = 0
        gItemData.dec3Kosu = 0
        gItemData.dec4KOSU = 0
        gItemData.decSKosu = 0

        '引数の値より、個数をセットする
        Select Case intType
            Case 1
                '1期前個数
                gItemData.dec1Kosu = dROW.Item("URIALL_KOSU")
            Case 2
                '2期前個数
                gItemData.dec2Kosu = dROW.Item("URIALL_KOSU")
            Case 3
                '3期前個数
                gItemData.dec3Kosu = dROW.Item("URIALL_KOSU")
            Case 4
                '4期前個数
                gItemData.dec4KOSU = dROW.Item("URIALL_KOSU")
            Case 5
                '前年同期
                gItemData.decZKosu = dROW.Item("TOT1_KOSU")
            Case 6
                '仕入個数
                gItemData.decSKosu = dROW.Item("SIRALL_KOSU")
        End Select

        'データが存在するか検索する
        drFIND = gdtbMain.Rows.Find(PA)
        ' A new main row is filled by subMain_Update before it is added, so it enters gdtbMain
        ' already holding its first quantities and slot. This relies on COUNT and every quantity
        ' column having a non-null default, since CInt and CDec of DBNull throw.
        If drFIND Is Nothing Then
            drFIND = gdtbMain.NewRow
            drFIND.Item("SUB") = gItemData.intSub
            drFIND.Item("HINBAN") = gItemData.strHinban
            drFIND.Item("BUMON_M") = intBUMON
            drFIND.Item("BUMON_S") = intKIKAKCD1
            Call subMain_Update(intType, drFIND, dROW)
            gdtbMain.Rows.Add(drFIND)
        Else
            Call subMain_Update(intType, drFIND, dROW)
        End If
    End Sub

    ''' <summary>
    ''' Adds the quantities staged in gItemData to RowFind. gdtbMAINSub records which slot (1 to 10)
    ''' each SUB/HINBAN/COLOR/SIZE combination owns, so the same color and size always add into the
    ''' same numbered columns of their main row.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)
        '更新処理
        Dim PA(3) As Object
        Dim DRFND As DataRow

        PA(0) = gItemData.intSub
        PA(1) = gItemData.strHinban
        PA(2) = gItemData.intColor
        PA(3) = gItemData.intSize
        ' Find needs gdtbMAINSub's primary key to be these four values in this order.
        DRFND = gdtbMAINSub.Rows.Find(PA)
        If DRFND Is Nothing Then
            DRFND = gdtbMAINSub.NewRow
            DRFND.Item("SUB") = gItemData.intSub
            DRFND.Item("HINBAN") = gItemData.strHinban
            DRFND.Item("COLOR") = gItemData.intColor
            DRFND.Item("SIZE") = gItemData.intSize
            ' A first-seen combination takes the next slot. The main row's COUNT goes from 0 to 1
            ' for the first color/size and to 2 for the second. The new count is written to both
            ' rows, so the main row keeps how many slots are in use.
            gItemData.intCount = CInt(RowFind.Item("COUNT")) + 1
            DRFND.Item("COUNT") = gItemData.intCount
            RowFind.Item("COUNT") = gItemData.intCount
            gdtbMAINSub.Rows.Add(DRFND)
        Else
            ' A combination seen before reuses its stored slot number and leaves the main row's
            ' COUNT unchanged.
            gItemData.intCount = DRFND.Item("COUNT")
        End If

        'ストアデータ存在有り
        '各個数の値を加算する
        '1期前個数
        RowFind.Item("1KOSU") = CDec(RowFind.Item("1KOSU")) + gItemData.dec1Kosu
        '2期前個数
        RowFind.Item("2KOSU") = CDec(RowFind.Item("2KOSU")) + gItemData.dec2Kosu
        '3期前個数
        RowFind.Item("3KOSU") = CDec(RowFind.Item("3KOSU")) + gItemData.dec3Kosu
        '4期前個数
        RowFind.Item("4KOSU") = CDec(RowFind.Item("4KOSU")) + gItemData.dec4KOSU
        '前年同期
        RowFind.Item("ZKOSU") = CDec(RowFind.Item("ZKOSU")) + gItemData.decZKosu
        '仕入個数
        RowFind.Item("SKOSU") = CDec(RowFind.Item("SKOSU")) + gItemData.decSKosu

        ' Only slots 1 to 10 have columns. From the eleventh distinct color/size of an item on,
        ' the quantities reach only the totals above, and no color, size or per-slot column is
        ' written. COLORn and SIZEn are overwritten with the same values each time, while the
        ' nKOSUn columns accumulate.
        Select Case gItemData.intCount
            Case 1
                RowFind.Item("COLOR1") = gItemData.intColor
                RowFind.Item("SIZE1") = gItemData.intSize
                RowFind.Item("1KOSU1") = CDec(RowFind.Item("1KOSU1")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU1") = CDec(RowFind.Item("2KOSU1")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU1") = CDec(RowFind.Item("3KOSU1")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU1") = CDec(RowFind.Item("4KOSU1")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU1") = CDec(RowFind.Item("ZKOSU1")) + gItemData.decZKosu
                RowFind.Item("SKOSU1") = CDec(RowFind.Item("SKOSU1")) + gItemData.decSKosu

            Case 2
                RowFind.Item("COLOR2") = gItemData.intColor
                RowFind.Item("SIZE2") = gItemData.intSize
                RowFind.Item("1KOSU2") = CDec(RowFind.Item("1KOSU2")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU2") = CDec(RowFind.Item("2KOSU2")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU2") = CDec(RowFind.Item("3KOSU2")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU2") = CDec(RowFind.Item("4KOSU2")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU2") = CDec(RowFind.Item("ZKOSU2")) + gItemData.decZKosu
                RowFind.Item("SKOSU2") = CDec(RowFind.Item("SKOSU2")) + gItemData.decSKosu

            Case 3
                RowFind.Item("COLOR3") = gItemData.intColor
                RowFind.Item("SIZE3") = gItemData.intSize
                RowFind.Item("1KOSU3") = CDec(RowFind.Item("1KOSU3")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU3") = CDec(RowFind.Item("2KOSU3")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU3") = CDec(RowFind.Item("3KOSU3")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU3") = CDec(RowFind.Item("4KOSU3")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU3") = CDec(RowFind.Item("ZKOSU3")) + gItemData.decZKosu
                RowFind.Item("SKOSU3") = CDec(RowFind.Item("SKOSU3")) + gItemData.decSKosu

            Case 4
                RowFind.Item("COLOR4") = gItemData.intColor
                RowFind.Item("SIZE4") = gItemData.intSize
                RowFind.Item("1KOSU4") = CDec(RowFind.Item("1KOSU4")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU4") = CDec(RowFind.Item("2KOSU4")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU4") = CDec(RowFind.Item("3KOSU4")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU4") = CDec(RowFind.Item("4KOSU4")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU4") = CDec(RowFind.Item("ZKOSU4")) + gItemData.decZKosu
                RowFind.Item("SKOSU4") = CDec(RowFind.Item("SKOSU4")) + gItemData.decSKosu

            Case 5
                RowFind.Item("COLOR5") = gItemData.intColor
                RowFind.Item("SIZE5") = gItemData.intSize
                RowFind.Item("1KOSU5") = CDec(RowFind.Item("1KOSU5")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU5") = CDec(RowFind.Item("2KOSU5")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU5") = CDec(RowFind.Item("3KOSU5")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU5") = CDec(RowFind.Item("4KOSU5")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU5") = CDec(RowFind.Item("ZKOSU5")) + gItemData.decZKosu
                RowFind.Item("SKOSU5") = CDec(RowFind.Item("SKOSU5")) + gItemData.decSKosu

            Case 6
                RowFind.Item("COLOR6") = gItemData.intColor
                RowFind.Item("SIZE6") = gItemData.intSize
                RowFind.Item("1KOSU6") = CDec(RowFind.Item("1KOSU6")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU6") = CDec(RowFind.Item("2KOSU6")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU6") = CDec(RowFind.Item("3KOSU6")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU6") = CDec(RowFind.Item("4KOSU6")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU6") = CDec(RowFind.Item("ZKOSU6")) + gItemData.decZKosu
                RowFind.Item("SKOSU6") = CDec(RowFind.Item("SKOSU6")) + gItemData.decSKosu

            Case 7
                RowFind.Item("COLOR7") = gItemData.intColor
                RowFind.Item("SIZE7") = gItemData.intSize
                RowFind.Item("1KOSU7") = CDec(RowFind.Item("1KOSU7")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU7") = CDec(RowFind.Item("2KOSU7")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU7") = CDec(RowFind.Item("3KOSU7")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU7") = CDec(RowFind.Item("4KOSU7")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU7") = CDec(RowFind.Item("ZKOSU7")) + gItemData.decZKosu
                RowFind.Item("SKOSU7") = CDec(RowFind.Item("SKOSU7")) + gItemData.decSKosu

            Case 8
                RowFind.Item("COLOR8") = gItemData.intColor
                RowFind.Item("SIZE8") = gItemData.intSize
                RowFind.Item("1KOSU8") = CDec(RowFind.Item("1KOSU8")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU8") = CDec(RowFind.Item("2KOSU8")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU8") = CDec(RowFind.Item("3KOSU8")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU8") = CDec(RowFind.Item("4KOSU8")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU8") = CDec(RowFind.Item("ZKOSU8")) + gItemData.decZKosu
                RowFind.Item("SKOSU8") = CDec(RowFind.Item("SKOSU8")) + gItemData.decSKosu

            Case 9
                RowFind.Item("COLOR9") = gItemData.intColor
                RowFind.Item("SIZE9") = gItemData.intSize
                RowFind.Item("1KOSU9") = CDec(RowFind.Item("1KOSU9")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU9") = CDec(RowFind.Item("2KOSU9")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU9") = CDec(RowFind.Item("3KOSU9")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU9") = CDec(RowFind.Item("4KOSU9")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU9") = CDec(RowFind.Item("ZKOSU9")) + gItemData.decZKosu
                RowFind.Item("SKOSU9") = CDec(RowFind.Item("SKOSU9")) + gItemData.decSKosu

            Case 10
                RowFind.Item("COLOR10") = gItemData.intColor
                RowFind.Item("SIZE10") = gItemData.intSize
                RowFind.Item("1KOSU10") = CDec(RowFind.Item("1KOSU10")) + gItemData.dec1Kosu
                RowFind.Item("2KOSU10") = CDec(RowFind.Item("2KOSU10")) + gItemData.dec2Kosu
                RowFind.Item("3KOSU10") = CDec(RowFind.Item("3KOSU10")) + gItemData.dec3Kosu
                RowFind.Item("4KOSU10") = CDec(RowFind.Item("4KOSU10")) + gItemData.dec4KOSU
                RowFind.Item("ZKOSU10") = CDec(RowFind.Item("ZKOSU10")) + gItemData.decZKosu
                RowFind.Item("SKOSU10") = CDec(RowFind.Item("SKOSU10")) + gItemData.decSKosu

        End Select
    End Sub
#End Region

#Region "棚卸不足数仮データセット設定"
    ''' <summary>
    ''' Rebuilds gdtbSub as every selected store crossed with every distinct hinban/JAN pair in
    ''' gudtOutTable_1: with 3 selected stores and 2 distinct items it ends with 6 rows. Its result
    ''' is whatever FncTANAKAN_New_Set returns, called only after gdtbSub has been fully rebuilt.
    ''' </summary>
    Private Function FncTANAKAN_Zaiko_Siire_Set() As Boolean
        Dim dRow As DataRow
        Dim i As Integer
        Dim intBUMON As Integer
        Dim intKIKAKCD1 As Integer
        Dim intROWS As Integer
        Dim j As Integer
        Dim intSet As Integer
        Dim intSUB As Integer
        Dim PA() As Object

        ' Stores are scanned by index 0 to mintTenpo_Max - 1 of mudtTENPO_SET, and only entries
        ' with blnTSEL set produce rows.
        intSet = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        ReDim PA(2)
        intBUMON = 0
        intKIKAKCD1 = 0

        ''変数の初期化
        gdtbSub.Clear()

        With gFrm集計明細
            intROWS = .gudtOutTable_1.Rows.Count
            For i = 0 To intROWS - 1
                With .gudtOutTable_1.Rows(i)
                    For j = 0 To intSet - 1
                        '対象店舗のみ抽出
                        If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(j).blnTSEL = True Then
                            ' The key is store code, hinban as String and JAN (GSYOHN) as Long, in
                            ' that order, matching the values written into the new row below.
                            PA(0) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(j).intCd
                            PA(1) = CStr(.Item("GHINBAN"))
                            PA(2) = CLng(.Item("GSYOHN"))

                            dRow = gdtbSub.Rows.Find(PA)
                            ' When the same store and item appear in several output rows, only the
                            ' first creates a row, so SUB comes from that first row's department
                            ' or maker.
                            If dRow Is Nothing Then
                                dRow = gdtbSub.NewRow
                                dRow.Item("TENPO") = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(j).intCd
                                dRow.Item("HINBAN") = CStr(.Item("GHINBAN"))
                                dRow.Item("JAN") = CLng(.Item("GSYOHN"))
                                If gintRbn3_Type = 1 Then
                                    intBUMON = .Item("GBUMON")
                                    intKIKAKCD1 = FncHINBAN_KIKAKCD1_Get(.Item("GMAKER"), .Item("GHINBAN"))
                                    intSUB = (intBUMON * 1000) + intKIKAKCD1
                                    dRow.Item("SUB") = intSUB
                                Else
                                    dRow.Item("SUB") = CInt(.Item("GMAKER"))
                                End If
                                gdtbSub.Rows.Add(dRow)
                            End If
                        End If
                    Next
                End With
            Next
        End With
        Return FncTANAKAN_New_Set()
    End Function

    ''' <summary>
    ''' Returns KIKAKCD1 for a maker/hinban pair, using gdtbHinban_MF as a cache keyed on the values
    ''' exactly as passed, so a hinban with trailing spaces is a separate entry. On a miss it calls
    ''' SubHINBAN_Get, takes KIKAKCD1 from element 0 of gobjHinban.mudtHINBAN and stores it. Later
    ''' calls for the same pair then skip SubHINBAN_Get.
    ''' </summary>
    Private Function FncHINBAN_KIKAKCD1_Get(ByVal intMAKER As Integer, ByVal strHINBAN As String) As Integer
        Dim dr As DataRow
        Dim PA(1) As Object

        PA(0) = intMAKER
        PA(1) = strHINBAN
        dr = gdtbHinban_MF.Rows.Find(PA)
        If dr Is Nothing Then
            dr = gdtbHinban_MF.NewRow

            '仕入品番マスター取得処理
            Call SubHINBAN_Get(intMAKER, strHINBAN)
            dr.Item("MAKER") = intMAKER
            dr.Item("HINBAN") = strHINBAN
            dr.Item("KIKAKCD1") = gobjHinban.mudtHINBAN(0).mintKIKAKCD1
            gdtbHinban_MF.Rows.Add(dr)
        End If

        Return dr.Item("KIKAKCD1")
    End Function
#End Region

#Region "品番MSTサブルーチン"
    ''' <summary>
    ''' Rebuilds gdtbSub with one row per store, hinban and JAN found in gudtOutTable_1, and always
    ''' returns True.
    ''' </summary>
    Private Function FncHinbanSyohn_To_dtbSUB() As Boolean
        Dim intI As Integer
        Dim intROW As Integer

        gdtbSub.Clear()

        With gFrm集計明細
            intROW = .gudtOutTable_1.Rows.Count

            For intI = 0 To intROW - 1
                subRowData_HinbanSyohn_Syori(.gudtOutTable_1.Rows(intI))
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Adds one gdtbSub row for the store, hinban and JAN of Row unless that key already exists. In
    ''' that case Row is ignored, and the first row's SSDATE and SUB stand.
    ''' </summary>
    Private Sub subRowData_HinbanSyohn_Syori(ByVal Row As DataRow)
        Dim drSUB As DataRow
        Dim PA(2) As Object
        Dim intBUMON As Integer
        Dim intKIKAKCD1 As Integer

        intBUMON = 0
        intKIKAKCD1 = 0

        PA(0) = CInt(Row.Item("GTENPO"))
        PA(1) = CStr(Row.Item("TENPOJAN_HINBAN"))
        PA(2) = CLng(Row.Item("GSYOHN"))

        drSUB = gdtbSub.Rows.Find(PA)

        If drSUB Is Nothing Then
            drSUB = gdtbSub.NewRow
            drSUB.Item("TENPO") = CInt(Row.Item("GTENPO"))
            drSUB.Item("HINBAN") = CStr(Row.Item("TENPOJAN_HINBAN"))
            drSUB.Item("JAN") = CLng(Row.Item("GSYOHN"))
            drSUB.Item("SSDATE") = CInt(Row.Item("TENPOJAN_UKEI_S"))
            ' Here the department comes from TENPOJAN_KOSU and the maker from TENPOJAN_COUNT. The
            ' packing matches subRowData_Syori: department 5 with KIKAKCD1 7 gives 5007.
            If gintRbn3_Type = 1 Then
                intBUMON = Row.Item("TENPOJAN_KOSU")
                intKIKAKCD1 = FncHINBAN_KIKAKCD1_Get(Row.Item("TENPOJAN_COUNT"), Row.Item("TENPOJAN_HINBAN"))
                drSUB.Item("SUB") = (intBUMON * 1000) + intKIKAKCD1
            Else
                drSUB.Item("SUB") = CInt(Row.Item("TENPOJAN_COUNT"))
            End If
            gdtbSub.Rows.Add(drSUB)
        End If
    End Sub
#End Region
End Class
