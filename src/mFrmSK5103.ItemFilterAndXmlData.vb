' Prepares the 品番 data for the ranking: FncgdtbMain_Set merges gdtbHinban rows into gdtbMain by
' their (SUB, HINBAN) key, and sub品番_範囲_To_集計 copies every HINBAN of gdtbHinban into the free 品番
' list of gFrm集計明細 and turns on its 品番 condition. XmlData groups string values for report titles,
' conditions, checkboxes, radio buttons, headers and the printer.
Option Strict On
Option Explicit On

Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always returns True; Rows.Find with a two-value key needs gdtbMain's primary key to be SUB
    ''' then HINBAN, and a missing key makes it throw.
    ''' </summary>
    Private Function FncgdtbMain_Set() As Boolean

        Dim drwMain As DataRow
        Dim drwHinban As DataRow
        Dim vntKey(1) As Object
        FncgdtbMain_Set = True

        With gdtbHinban
            For ii As Integer = 0 To .Rows.Count - 1
                drwHinban = .Rows(ii)
                ' CType to Integer throws if SUB holds DBNull or a non-numeric value.
                vntKey(0) = CType(drwHinban("SUB"), Integer)
                vntKey(1) = CType(drwHinban("HINBAN"), String)
                drwMain = gdtbMain.Rows.Find(vntKey)

                ' Existing rows are left unchanged; when HINBAN repeats under the same SUB in
                ' gdtbHinban, only the first occurrence is added, because later ones find it.
                If drwMain Is Nothing Then
                    'キー値が取得できない場合に行追加
                    drwMain = gdtbMain.NewRow
                    drwMain("SUB") = drwHinban("SUB")
                    drwMain("HINBAN") = drwHinban("HINBAN")
                    drwMain("KOSU") = drwHinban("KOSU")
                    drwMain("URKEI") = drwHinban("URKEI")
                    drwMain("DKEI") = drwHinban("DKEI")
                    drwMain("MAKER") = drwHinban("MAKER")
                    drwMain("BUMON") = drwHinban("BUMON")
                    drwMain("BUMON_M") = drwHinban("BUMON_M")
                    drwMain("BUMON_S") = drwHinban("BUMON_S")
                    gdtbMain.Rows.Add(drwMain)
                End If
            Next ii
        End With

    End Function

    ''' <summary>
    ''' Fills gFrm集計明細 with every HINBAN of gdtbHinban in row order and marks the 品番 condition as in
    ''' use.
    ''' </summary>
    Private Sub sub品番_範囲_To_集計()

        ' Equals -1 for an empty table, so the loop is skipped and the list stays empty with a
        ' count of 0.
        Dim Maxrow As Integer = gdtbHinban.Rows.Count - 1
        Dim ii As Integer
        Dim ss As Integer = -1
        Dim drwHinban As DataRow

        With gFrm集計明細
            .gPara基本(Frm集計明細.mFrm集計明細.EParaMstKBN.EParaMstKBN_品番).blnWhereFlag = True

            ' Empties the list before refilling, so a later call does not keep entries from an
            ' earlier one.
            ReDim .mudtHINBAN_SET(-1)
            .mintHINBAN_Free_MAX = 0
            .mblnHINBANFree = True

            For ii = 0 To Maxrow

                drwHinban = gdtbHinban.Rows(ii)

                ss += 1
                ' Keeps the count equal to the filled length, e.g. three rows give indexes 0 to 2
                ' and a count of 3.
                .mintHINBAN_Free_MAX = ss + 1
                ' Grows the array by one per row while keeping earlier entries.
                ReDim Preserve .mudtHINBAN_SET(ss)
                .mudtHINBAN_SET(ss) = CType(drwHinban("HINBAN"), String)
            Next ii
        End With

    End Sub

    ''' <summary>
    ''' Holds the string values of report titles, selected conditions, dates, checkboxes, radio
    ''' buttons, header lines and the printer name.
    ''' </summary>
    Structure XmlData
        '**←[複数店舗選択] 2011/10/28 [START]
        '<summary>Xml名称</summary>
        Dim Xml名称 As String
        '**←[複数店舗選択] 2011/10/28 [e n d]
        '<summary>Xmlタイトル</summary>
        Dim Xmlタイトル As String
        '<summary>Xml店舗</summary>
        Dim Xml店舗 As String
        '<summary>Xml年月</summary>
        Dim Xml年月 As String
        '<summary>Xml日付</summary>
        Dim Xml日付 As String
        '**←[大分類追加] 2012/02/16 [START]
        '<summary>Xml大分類</summary>
        Dim Xml大分類 As String
        '**←[大分類追加] 2012/02/16 [e n d]
        '<summary>Xml分類</summary>
        Dim Xml分類 As String
        '<summary>Xml部門</summary>
        Dim Xml部門 As String
        '<summary>Xml仕入先</summary>
        Dim Xml仕入先 As String
        '<summary>Xmlメーカー</summary>
        Dim Xmlメーカー As String
        '<summary>Xml商品</summary>
        Dim Xml商品 As String
        '<summary>Xml得意先</summary>
        Dim Xml得意先 As String
        '<summary>Xml担当者</summary>
        Dim Xml担当者 As String
        '<summary>Xmlクラス</summary>
        Dim Xmlクラス As String
        '<summary>Xml委託</summary>
        Dim Xml委託 As String
        '<summary>Xmlレポート</summary>
        Dim Xmlレポート As String
        '<summary>Xmlレジ</summary>
        Dim Xmlレジ As String

        '**←[パラメータ追加(品番）] 2012/02/16 [START]
        '<summary>Xml品番</summary>
        Dim Xml品番 As String
        '<summary>Xmlカラー</summary>
        Dim Xmlカラー As String
        '<summary>Xmlサイズ</summary>
        Dim Xmlサイズ As String
        '<summary>Xml季節</summary>
        Dim Xml季節 As String
        '**←[パラメータ追加(品番）] 2012/02/16 [e n d]

        '<summary>Xml年月日</summary>
        Dim Xml年月日 As String
        '<summary>Xml年月日２</summary>
        Dim Xml年月日２ As String
        '<summary>Xml年月日３</summary>
        Dim Xml年月日３ As String
        '<summary>Xml年月日４</summary>
        Dim Xml年月日４ As String


        '<summary>Xmlチェック1</summary>
        Dim Xmlチェック1 As String
        '<summary>Xmlチェック2</summary>
        Dim Xmlチェック2 As String

        '<summary>Xmlラジオ1</summary>
        Dim Xmlラジオ1 As String
        '<summary>Xmlラジオ2</summary>
        Dim Xmlラジオ2 As String
        '<summary>Xmlラジオ3</summary>
        Dim Xmlラジオ3 As String

        '<summary>Xml帳票ヘッダーA</summary>
        Dim Xml帳票ヘッダーA As String
        '<summary>Xml帳票ヘッダーB</summary>
        Dim Xml帳票ヘッダーB As String
        '<summary>Xml帳票ヘッダーC</summary>
        Dim Xml帳票ヘッダーC As String
        '<summary>Xml帳票ヘッダーD</summary>
        Dim Xml帳票ヘッダーD As String

        '<summary>Xmlプリンター</summary>
        Dim Xmlプリンター As String
    End Structure

End Class
