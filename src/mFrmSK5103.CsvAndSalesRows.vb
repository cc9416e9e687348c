' Turns grouped sales data into CSV lines and builds the working tables those lines are drawn
' from. subdtbData_To_dtbSUB_URIAGE sends each row of gFrm集計明細.gudtOutTable_1 to
' subRowData_Uriage_Syori, which adds quantity, sales and cost into gdtbHinban per group key and
' HINBAN and records each store, HINBAN and JAN combination once in gdtbSub.
' FncdtbTable_To_dtbMain_Syori sends the same source rows to subRowData_Syori by type.
' fncCSV_Write_Item turns every gdtbMain row into one comma-joined line and passes it to
' FncCSV_Write, which writes it through gobjCommDB. gintRbn3_Type is shared state: it decides both
' how group keys are built and which column order the CSV uses.
Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

#Region "CSV出力処理"

    ''' <summary>
    ''' Returns True when every gdtbMain row was written, or False at the first failed write; lines
    ''' written before the failure stay written. Each line is built field by field, and every field,
    ''' the last included, is followed by a comma, so each line ends in a comma.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim intRowCount As Integer
        Dim intCnt_Row As Integer
        Dim intBumon_M As Integer, intBumon_S As Integer
        Dim drNew As DataRow
        Dim strData As String

        intRowCount = gdtbMain.Rows.Count
        intCnt_Row = 0
        intBumon_M = 0

        ' The progress bar's maximum is the last row index because the current value runs from 0
        ' to intRowCount - 1. With no rows the maximum is -1, the loop never runs and the function
        ' returns True.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intRowCount - 1
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0

        '----- 変数初期化 -----
        fncCSV_Write_Item = True
        For intCnt_Row = 0 To intRowCount - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCnt_Row
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            drNew = gdtbMain.Rows(intCnt_Row)
            strData = ""

            ' Type 1 leads with the department pair, the item and then the maker. Any other type
            ' leads with the maker, the item and then the single BUMON column, so the column order
            ' depends on the current gintRbn3_Type.
            If gintRbn3_Type = 1 Then
                intBumon_M = drNew("BUMON_M")
                intBumon_S = drNew("BUMON_S")
                strData = strData & Format(intBumon_M, "#0") & "-" & Format(intBumon_S, "#0") & ","
                ' A sub-department of 0 writes only the main department name. Otherwise both names
                ' are joined by "-", in the same way the codes are joined, so 12 and 3 give "12-3"
                ' in the code column.
                If intBumon_S = 0 Then
                    strData = strData & fncBumon_Nm_Get(intBumon_M, 0) & ","
                Else
                    strData = strData & fncBumon_Nm_Get(intBumon_M, 0) & "-" & fncBumon_Nm_Get(intBumon_M, intBumon_S) & ","
                End If
                strData = strData & CStr(drNew("HINBAN")) & ","
                ' SubHINBAN_Get must run before gobjHinban.mudtHINBAN(0) is read. The name here
                ' and the UKIN and KIKAKCD2 values below all come from that first entry, which
                ' this call refills for the current maker and trimmed HINBAN.
                SubHINBAN_Get(drNew("MAKER"), CStr(drNew("HINBAN")).Trim)
                strData = strData & gobjHinban.mudtHINBAN(0).mstrHINBAN_Nm & ","
                strData = strData & Format(CInt(drNew("MAKER")), "#0") & ","
                strData = strData & fncmaker_Nm_Get(drNew("MAKER")) & ","
            Else
                strData = strData & Format(CInt(drNew("MAKER")), "#0") & ","
                strData = strData & fncmaker_Nm_Get(drNew("MAKER")) & ","
                strData = strData & CStr(drNew("HINBAN")) & ","
                SubHINBAN_Get(drNew("MAKER"), CStr(drNew("HINBAN")).Trim)
                strData = strData & gobjHinban.mudtHINBAN(0).mstrHINBAN_Nm & ","
                strData = strData & Format(CInt(drNew("BUMON")), "#0") & ","
                strData = strData & fncBumon_Nm_Get(drNew("BUMON"), 0) & ","
            End If
            strData = strData & Format(gobjHinban.mudtHINBAN(0).mdecUKIN, "#0") & ","
            ' The spec name is looked up with the row's BUMON column in both layouts, even in type
            ' 1, where the leading columns show BUMON_M and BUMON_S instead.
            strData = strData & fncKIKAK_Nm_Get(drNew("BUMON"), 2, gobjHinban.mudtHINBAN(0).mintKIKAKCD2) & ","
            strData = strData & Format(CInt(drNew("KOSU")), "#0") & ","
            strData = strData & Format(CInt(drNew("URKEI")), "#0") & ","
            ' The margin field is left empty when cost or sales is zero, so a zero sales total is
            ' never used as a divisor. Otherwise it is (sales - cost) / sales * 100, rounded by
            ' "#0": sales 1000 and cost 600 give 40.
            If CDec(drNew("DKEI")) = 0 Or CDec(drNew("URKEI")) = 0 Then
                strData = strData & ","
            Else
                strData = strData & Format((CDec(drNew("URKEI")) - CDec(drNew("DKEI"))) / CDec(drNew("URKEI")) * 100, "#0") & ","
            End If
            ' Ten fixed colour/size slots follow, numbered 1 to 10. Each slot writes its colour
            ' code and name, its size code and name, and six quantity columns, so every line has
            ' the same number of fields whether or not a slot is used.
            strData = strData & Format(CInt(drNew("COLOR1")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR1")) & ","
            strData = strData & Format(CInt(drNew("SIZE1")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE1")) & ","
            strData = strData & Format(CInt(drNew("SKOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU1")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR2")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR2")) & ","
            strData = strData & Format(CInt(drNew("SIZE2")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE2")) & ","
            strData = strData & Format(CInt(drNew("SKOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU2")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR3")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR3")) & ","
            strData = strData & Format(CInt(drNew("SIZE3")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE3")) & ","
            strData = strData & Format(CInt(drNew("SKOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU3")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR4")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR4")) & ","
            strData = strData & Format(CInt(drNew("SIZE4")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE4")) & ","
            strData = strData & Format(CInt(drNew("SKOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU4")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR5")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR5")) & ","
            strData = strData & Format(CInt(drNew("SIZE5")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE5")) & ","
            strData = strData & Format(CInt(drNew("SKOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU5")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR6")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR6")) & ","
            strData = strData & Format(CInt(drNew("SIZE6")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE6")) & ","
            strData = strData & Format(CInt(drNew("SKOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU6")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR7")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR7")) & ","
            strData = strData & Format(CInt(drNew("SIZE7")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE7")) & ","
            strData = strData & Format(CInt(drNew("SKOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU7")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR8")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR8")) & ","
            strData = strData & Format(CInt(drNew("SIZE8")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE8")) & ","
            strData = strData & Format(CInt(drNew("SKOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU8")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR9")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR9")) & ","
            strData = strData & Format(CInt(drNew("SIZE9")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE9")) & ","
            strData = strData & Format(CInt(drNew("SKOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU9")), "#0") & ","
            strData = strData & Format(CInt(drNew("COLOR10")), "#0") & ","
            strData = strData & fncColor_Nm_Get(drNew("COLOR10")) & ","
            strData = strData & Format(CInt(drNew("SIZE10")), "#0") & ","
            strData = strData & fncSize_Nm_Get(drNew("SIZE10")) & ","
            strData = strData & Format(CInt(drNew("SKOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("4KOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("3KOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("2KOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("1KOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("ZKOSU10")), "#0") & ","
            strData = strData & Format(CInt(drNew("SSDATE")), "#0") & ","
            ' A zero SSDATE writes an empty day-count field after the raw value.
            If CInt(drNew("SSDATE")) = 0 Then
                strData = strData & ","
            Else
                ' SSDATE and gintInS_Date are held as eight-digit integers. Each is formatted into
                ' a slash-separated string for CDate, and the day difference plus one is written,
                ' so the count includes both end days: equal dates give 1, and SSDATE one day
                ' earlier gives 2.
                strData = strData & (DateDiff(DateInterval.Day, CDate(Format(CInt(drNew("SSDATE")), "0000/00/00")), CDate(Format(gintInS_Date, "0000/00/00"))) + 1) & ","
            End If

            If FncCSV_Write(strData) = False Then
                fncCSV_Write_Item = False
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Writes one prepared line through gobjCommDB.pfcCSV_Write_Item under gstrPGMID and returns
    ''' whether it succeeded. The line is passed on exactly as built.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        FncCSV_Write = True

        '----- CSV行出力 -----
        With gobjCommDB
            If .pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Else
                ' On failure, message 20/20 is fetched and shown only if FncGET_MSG finds it, but
                ' False is returned either way so the caller stops its loop.
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                FncCSV_Write = False
            End If
        End With
    End Function

#End Region

#Region "売上データ作成"

    ''' <summary>
    ''' Feeds every row of gFrm集計明細.gudtOutTable_1, in table order, to subRowData_Uriage_Syori.
    ''' Running it twice over the same rows doubles the totals in gdtbHinban, because that routine
    ''' adds to rows it finds.
    ''' </summary>
    Private Sub subdtbData_To_dtbSUB_URIAGE()
        Dim intTable_Row_Count As Integer
        Dim intCntRow As Integer

        With gFrm集計明細
            intTable_Row_Count = .gudtOutTable_1.Rows.Count
            For intCntRow = 0 To intTable_Row_Count - 1
                subRowData_Uriage_Syori(.gudtOutTable_1.Rows(intCntRow))
            Next
        End With
    End Sub


    ''' <summary>
    ''' Folds one source row into gdtbHinban, which holds totals per group key and HINBAN, and into
    ''' gdtbSub, which holds each store, HINBAN and JAN combination once.
    ''' </summary>
    Private Sub subRowData_Uriage_Syori(ByVal dRow As DataRow)

        Dim dRowWork As DataRow
        Dim dRowSub As DataRow
        Dim intBumon_M As Integer, intKikakcd1 As Integer, intBumon As Integer
        Dim strKeys(1) As Object
        Dim strKeysSub(2) As Object

        '----- 初期処理 -----
        intBumon_M = 0
        intKikakcd1 = 0

        ' In type 1 the key packs the department and KIKAKCD1 as department * 1000 + code, so
        ' department 12 with code 3 gives 12003. The two parts stay distinct only while the code
        ' is below 1000. Any other type uses the maker code as the key, and BUMON_M and BUMON_S
        ' are stored as 0.
        If gintRbn3_Type = 1 Then
            intBumon_M = dRow("GBUMON")
            intKikakcd1 = FncHINBAN_KIKAKCD1_Get(dRow("GMAKER"), dRow("GHINBAN"))
            intBumon = intBumon_M * 1000 + intKikakcd1
        Else
            intBumon = dRow("GMAKER")
        End If

        strKeys(0) = intBumon
        strKeys(1) = CStr(dRow("GHINBAN"))

        ' Rows.Find needs gdtbHinban's primary key to be SUB and HINBAN, in that order, matching
        ' strKeys. If the key differs in its columns or their order, the lookup fails or throws.
        dRowWork = gdtbHinban.Rows.Find(strKeys)
        If dRowWork Is Nothing Then
            dRowWork = gdtbHinban.NewRow
            dRowWork("SUB") = intBumon
            dRowWork("HINBAN") = CStr(dRow("GHINBAN"))
            dRowWork("MAKER") = CInt(dRow("GMAKER"))
            dRowWork("BUMON") = CInt(dRow("GBUMON"))
            dRowWork("BUMON_M") = intBumon_M
            dRowWork("BUMON_S") = intKikakcd1
            ' The new row is totalled before it is added. subdtbHinban_UpDate reads KOSU, URKEI
            ' and DKEI from it, so those columns must start out numeric, for example with a
            ' default of 0; otherwise CDec of an empty value throws.
            subdtbHinban_UpDate(dRowWork, dRow)
            gdtbHinban.Rows.Add(dRowWork)
        Else
            subdtbHinban_UpDate(dRowWork, dRow)
        End If

        '----- 売上データセット -----
        strKeysSub(0) = CInt(dRow("GTENPO"))
        ' gdtbSub's primary key must be store, HINBAN and JAN, in this order and with these types,
        ' for Find to match.
        strKeysSub(1) = CStr(dRow("GHINBAN"))
        strKeysSub(2) = CLng(dRow("GSYOHN"))
        dRowSub = gdtbSub.Rows.Find(strKeysSub)
        ' Only the first source row for a store, HINBAN and JAN combination creates an entry, and
        ' its SUB key is kept. Later duplicates change nothing in gdtbSub, though their amounts
        ' were still added to gdtbHinban above.
        If dRowSub Is Nothing Then
            dRowSub = gdtbSub.NewRow
            dRowSub("TENPO") = CInt(dRow("GTENPO"))
            dRowSub("HINBAN") = CStr(dRow("GHINBAN"))
            dRowSub("JAN") = CLng(dRow("GSYOHN"))
            dRowSub("SUB") = intBumon
            gdtbSub.Rows.Add(dRowSub)
        End If

    End Sub

    ''' <summary>
    ''' Adds the source row's all-period quantity, sales and cost to the running totals of the found
    ''' or new gdtbHinban row. These KOSU, URKEI and DKEI columns have the same names as those
    ''' fncCSV_Write_Item reads.
    ''' </summary>
    Private Sub subdtbHinban_UpDate(ByVal FindRowHinban As DataRow, ByVal dRow As DataRow)

        FindRowHinban("KOSU") = CDec(FindRowHinban("KOSU")) + CDec(dRow("URIALL_KOSU"))
        FindRowHinban("URKEI") = CDec(FindRowHinban("URKEI")) + CDec(dRow("URIALL_URKEI"))
        FindRowHinban("DKEI") = CDec(FindRowHinban("DKEI")) + CDec(dRow("URIALL_DKEI"))

    End Sub

#End Region

#Region "集計データ作成"

    ''' <summary>
    ''' Types 1 through 6 each pass every gudtOutTable_1 row, with the type, to subRowData_Syori.
    ''' Any other intType leaves the tables untouched, and the shown code returns True in every
    ''' case.
    ''' </summary>
    Private Function FncdtbTable_To_dtbMain_Syori(ByVal intType As Integer) As Boolean
        Dim intCntRow As Integer
        Dim intTable_Row_Count As Integer

        FncdtbTable_To_dtbMain_Syori = True

        With gFrm集計明細
            Select Case intType
                Case 1
                    intTable_Row_Count = .gudtOutTable_1.Rows.Count
                    For intCntRow = 0 To intTable_Row_Count - 1
                        subRowData_Syori(intType, .gudtOutTable_1.Rows(intCntRow))
                    Next
                Case 2, 3, 4, 5, 6
                    intTable_Row_Count = .gudtOutTable_1.Rows.Count
                    For intCntRow = 0 To intTable_Row_Count - 1
                        subRowData_Syori(intType, .gudtOutTable_1.Rows(intCntRow))
                    Next
            End Select
        End With
    End Function

#End Region

End Class
