' Builds the default screen and report definition for this form and turns it into the in-memory
' item tables the form works from. subXML_NoFile fills mXml画面定義 with fixed comma-separated rows
' and writes the whole object to mstrXml画面定義_File in Shift_JIS through serializer.
' subXml_to_項目Data reads every row of mXml画面定義, splits it on commas and passes the pieces to a
' converter for that kind of row. The converters copy the pieces into global arrays such as
' gudt項目Data, gudtチェックボックス項目Data and gudtラジオボックス項目Data, at slots named by C_ constants. mXml画面定義
' is the state the two methods share, so it must be filled before subXml_to_項目Data runs.
Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills every field of mXml画面定義 with a fixed default, then saves it, so the definition file
    ''' exists with these values afterwards.
    ''' </summary>
    Private Sub subXML_NoFile()

        '項目の初期設定
        mXml画面定義.Xml名称 _
            = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル _
            = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,品番別ﾍﾞｽﾄﾗﾝｷﾝｸﾞ(企画)    　　　　　                   ,                  ,"
        mXml画面定義.Xml店舗 _
            = "Dummy,店舗コード*:   ,0010,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 _
            = "Dummy,基準年月*:     ,0001,000,0220,0360,0005,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 _
            = "Dummy,基準日付*:     ,0001,001,0220,0385,0006,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000007,00000001,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 _
            = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 _
            = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 _
            = "Dummy,アイテム*:  　 ,0010,006,0220,0160,0002,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 _
            = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー _
            = "Dummy,ブランド*: ,0010,008,0220,0210,0003,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 _
            = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 _
            = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 _
            = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス _
            = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 _
            = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート _
            = "Dummy,表示数 :   ,0001,015,0220,0470,0007,0001,0999,00001,0000,レポート　            ,000000000,0000000000008,0000000009999,0000000002,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ _
            = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' Unlike every other item row here, InitFrom is blank spaces and InitTo is letters rather
        ' than digits, so any code reading those columns for this item must accept text.
        mXml画面定義.Xml品番 _
            = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー _
            = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ _
            = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 _
            = "Dummy,シーズン*: 　　,0010,021,0220,0260,0004,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000009999,0000000004,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 _
            = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ _
            = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ _
            = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ _
            = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Check box rows use their own layout: flag, group box caption, X, Y, width and height,
        ' then eight groups of flag, X, Y and caption, one group per box.
        mXml画面定義.Xmlチェック1 _
            = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 _
            = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' The radio rows start with a full-width space before Dummy, which does no harm because
        ' position 0 is never read by the radio converter.
        mXml画面定義.Xmlラジオ1 _
            = "　Dummy,1,表示順　　　,220,420,590,050,1,100,018,売上額  ,1,300,018,売上数  ,0,588,024,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 _
            = "　Dummy,1,対象期間    ,220,310,750,050,1,100,018,日 次   ,1,200,018,週 間   ,1,300,018,月 間   ,1,400,018,半 期   ,1,500,018,年 間   ,1,600,018,期 間　　       ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ3 _
            = "　Dummy,1,集計単位    ,220,505,590,050,1,100,018,アイテム,1,300,018,ブランド,0,450,018,月 間   ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        ' Header rows A and D hold only empty columns after the placeholder.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Column captions for report header B, in output order; the run of empty entries at the
        ' end pads the row out.
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,部門,部門名称,品番,品番名称,メーカー,メーカー名称,上代,素材,実売数,実売額,粗利額,カラー,カラー名称,サイズ,サイズ名称,総仕入,－３週売上,－２週売上,先週売上,今週売上,在庫,店頭投入日,在庫日数,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,メーカー,メーカー名称,品番,品番名称,部門,部門名称,上代,素材,実売数,実売額,粗利額,カラー,カラー名称,サイズ,サイズ名称,前回個数,売上個数,対比,在庫個数,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"


        mXml画面定義.Xmlプリンター = ""


        ' Passing False overwrites any existing file rather than appending, so every call replaces
        ' the whole definition.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        '書き込む
        serializer.Serialize(sw, mXml画面定義)
        '閉じる
        sw.Close()

    End Sub

    ''' <summary>
    ''' Converts each row of mXml画面定義 into its table slot, one row per call, in a fixed sequence of
    ''' items, check boxes, radio groups and report headers, ending with the command string.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        ' Element 0 of gudt項目Data holds the title row; its Home value is set here directly to 14.
        gudt項目Data(0).mintHome = 14  'ホーム

        'タイトル
        Dim strXmlData() As String

        ' Split keeps the Dummy placeholder at index 0 and, because of the trailing comma, adds an
        ' empty last element.
        strXmlData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strXmlData, 0)

        '店舗
        strXmlData = Split(mXml画面定義.Xml店舗, ",")
        ' For the default 店舗 row this passes index 1 as the label text, index 2 as 0010, index 3
        ' as 003 and index 4 as 0220, following the column order of Xml名称.
        sub各項目定義変換処理(strXmlData, C_店舗)
        '年月
        strXmlData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strXmlData, C_年月)
        '日付
        strXmlData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strXmlData, C_日付)

        '大分類
        strXmlData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strXmlData, C_大分)
        '分類
        strXmlData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strXmlData, C_分類)
        '部門
        strXmlData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strXmlData, C_部門)
        '仕入先
        strXmlData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strXmlData, C_仕入先)
        'メーカー
        strXmlData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strXmlData, C_メーカー)
        'SNAME
        strXmlData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strXmlData, C_商品)
        '得意先
        strXmlData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strXmlData, C_得意先)
        '担当者
        strXmlData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strXmlData, C_担当者)
        'クラス
        strXmlData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strXmlData, C_クラス)
        '委託
        strXmlData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strXmlData, C_委託)
        'レポートno
        strXmlData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strXmlData, C_レポート)
        'レジ
        strXmlData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strXmlData, C_レジ)
        '品番
        strXmlData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strXmlData, C_品番)
        'カラー
        strXmlData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strXmlData, C_カラー)
        'サイズ
        strXmlData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strXmlData, C_サイズ)

        '季節
        strXmlData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strXmlData, C_季節)
        '年月日
        strXmlData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strXmlData, C_年月日)
        '年月日
        strXmlData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strXmlData, C_年月日２)
        '年月日
        strXmlData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strXmlData, C_年月日３)
        '年月日
        strXmlData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strXmlData, C_年月日４)

        'チェックボックス１
        strXmlData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check box rows go to their own converter because their column layout differs from the
        ' item rows.
        subチェックボックス定義変換処理(strXmlData, C_チェック1)
        'チェックボックス２
        strXmlData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strXmlData, C_チェック2)

        'ラジオボックス１
        strXmlData = Split(mXml画面定義.Xmlラジオ1, ",")
        ' Each radio row fills one group box definition; for the default Xmlラジオ2 row, six options
        ' are flagged 1 at X 100, 200 through 600 and Y 018.
        subラジオボックス定義変換処理(strXmlData, C_ラジオ1)
        'ラジオボックス２
        strXmlData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strXmlData, C_ラジオ2)
        'ラジオボックス３
        strXmlData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strXmlData, C_ラジオ3)

        '帳票のヘッダー
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' The four header rows fill slots C_ヘッダー1 to C_ヘッダー4 in order A, B, C, D.
        sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー1)
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー2)
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー3)
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー4)

        ' The printer name is not split; the stored value is copied as is into gstrPrinterNm.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand is a separate input from mXml画面定義, but it is split on commas in the same way
        ' before conversion.
        strXmlData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strXmlData)

    End Sub


    ''' <summary>
    ''' Copies one split check box row into gudtチェックボックス項目Data(intI); the row must have at least 39
    ''' elements, otherwise indexing past the end throws.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'チェックボックス項目
        With gudtチェックボックス項目Data(intI)
            ' Strings are assigned to numeric and Boolean fields through implicit conversion, so a
            ' non-numeric piece here throws InvalidCastException.
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            ' With the default Xmlチェック1 row, X is 220, Y is 430, width is 590 and height is 62,
            ' since "062" converts to 62.
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            ' Box n reads four pieces starting at index 7 + 4 × (n − 1): flag, X, Y and caption.
            ' Box 3, for example, starts at 15. A flag of "1" converts to True and "0" to False.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            ' Captions are trimmed because the rows pad them with spaces, so "box3    " is stored
            ' as "box3".
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim

            ' Boxes 5 to 8 follow the same four-piece pattern; the last caption is at index 38,
            ' and any element after it is ignored.
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With

    End Sub

    ''' <summary>
    ''' Same layout and index arithmetic as the check box converter, but the values are written into
    ''' gudtラジオボックス項目Data(intI).
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'ラジオボックス項目
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            ' Option n starts at index 7 + 4 × (n − 1). With Xmlラジオ1, option 1 is flagged 1 at X
            ' 100 and Y 018 with the caption 売上額.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim

            ' Options 5 to 8 still need their pieces present even when flagged 0, because each
            ' index is read unconditionally.
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            ' Index 38 is the highest one read, so with the trailing comma, the default rows split
            ' into 40 elements and the last, empty one is unused.
            .mstrchkNm8 = strData(38).Trim
        End With

    End Sub

End Class
