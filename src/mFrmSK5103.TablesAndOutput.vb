' Builds the column layouts of the in-memory tables held in ModSK5103_Main and runs the actions of
' the print-range form's function keys. Each table method clears the table's rows, adds typed
' columns with a default of 0 or "" and sets a composite primary key, so rows can be found by key
' and a duplicate key is refused. gdtbMain has the widest layout, with ten numbered color/size
' slots, and gdtbMAINSub, gdtbSub, gdtbHinban and gdtbHinban_MF each share HINBAN and some of SUB,
' MAKER and SSDATE with it. gFrmプリント範囲_Out first resets the progress display. For an output key it
' then runs the condition check and the data fetch in that order and, when gdtbMain has rows,
' takes one of four output paths, reporting status through gobjCommDB messages and the CntFP
' control.
Option Strict Off
Option Explicit On

Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

    '*******************************************************************************
    '　SK5103:品番別ベストランキング（企画）
    '*******************************************************************************


    '==========================================================================================
    ' メイン処理
    '==========================================================================================
    Private Sub subMainDataTable_Set()
        ' The array has two elements (indexes 0 and 1) because a VB array bound is the upper
        ' index, and it becomes the composite key SUB+HINBAN.
        Dim pfcolmain(1) As DataColumn      'プライマリーキー定義用

        'クリア
        ModSK5103_Main.gdtbMain.Clear()

        '定義
        'プライマリーキーを登録
        pfcolmain(0) = ModSK5103_Main.gdtbMain.Columns.Add("SUB", Type.GetType("System.Int32"))
        ' DefaultValue fills any column a new row leaves unset, so NewRow starts with SUB = 0 and
        ' HINBAN = "" instead of DBNull.
        ModSK5103_Main.gdtbMain.Columns("SUB").DefaultValue = 0
        ' The default "" counts as a real key value, so two rows both left at SUB 0 and HINBAN ""
        ' collide on the primary key.
        pfcolmain(1) = ModSK5103_Main.gdtbMain.Columns.Add("HINBAN", Type.GetType("System.String"))
        ModSK5103_Main.gdtbMain.Columns("HINBAN").DefaultValue = ""

        ' Assigning PrimaryKey makes both columns non-null and the pair unique, and Rows.Find then
        ' takes the values in this order, e.g. Find(New Object() {1, "A100"}) looks for SUB 1 with
        ' HINBAN "A100".
        ModSK5103_Main.gdtbMain.PrimaryKey = pfcolmain

        'レコード登録
        ModSK5103_Main.gdtbMain.Columns.Add("MAKER", Type.GetType("System.Int32"))
        ' MAKER, BUMON, BUMON_M and BUMON_S are Int32 columns defaulting to 0, the same names and
        ' types that gdtbHinban declares, so values moved between the two tables keep their type.
        ModSK5103_Main.gdtbMain.Columns("MAKER").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("BUMON", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("BUMON").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("BUMON_M", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("BUMON_M").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("BUMON_S", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("BUMON_S").DefaultValue = 0

        ' URKEI, KOSU and DKEI are Decimal, as in gdtbHinban, and DataColumn converts the integer
        ' literal 0 given as DefaultValue to Decimal 0.
        ModSK5103_Main.gdtbMain.Columns.Add("URKEI", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("URKEI").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("DKEI", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("DKEI").DefaultValue = 0

        ' These six Decimal names (SKOSU, 4KOSU, 3KOSU, 2KOSU, 1KOSU, ZKOSU) recur in every
        ' numbered slot below with the slot number appended, e.g. 4KOSU3 belongs to slot 3.
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU").DefaultValue = 0
        ' A name starting with a digit is a legal DataColumn name, but in DataTable.Select,
        ' Compute or an expression column it must be written in brackets, e.g. "[4KOSU] > 0", or
        ' the expression parser rejects it.
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU").DefaultValue = 0

        ' COUNT is an Int32 counter column between the unnumbered quantities and the slots, and it
        ' starts at 0 in each new row.
        ModSK5103_Main.gdtbMain.Columns.Add("COUNT", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COUNT").DefaultValue = 0

        ' Slots 1 to 10 follow, each with the same eight columns: COLOR n and SIZE n as Int32,
        ' then SKOSU n, 4KOSU n, 3KOSU n, 2KOSU n, 1KOSU n and ZKOSU n as Decimal. A slot's column
        ' is addressed by joining base name and number, e.g. "SKOSU" & 7 gives SKOSU7, so adding a
        ' slot means repeating all eight Add and DefaultValue pairs with the new number.
        ModSK5103_Main.gdtbMain.Columns.Add("COLOR1", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE1", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU1").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU1", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU1").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR2", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE2", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU2").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU2", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU2").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR3", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE3", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU3").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU3", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU3").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR4", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE4", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU4").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU4", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU4").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR5", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE5", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU5").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU5", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU5").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR6", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE6", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU6").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU6", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU6").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR7", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE7", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU7").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU7", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU7").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR8", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE8", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU8").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU8", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU8").DefaultValue = 0

        ModSK5103_Main.gdtbMain.Columns.Add("COLOR9", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE9", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU9").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU9", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU9").DefaultValue = 0

        ' Slot 10 is the last, and with SSDATE the table ends up with 97 columns: 16 before the
        ' slots, 80 in the ten slots and SSDATE last.
        ModSK5103_Main.gdtbMain.Columns.Add("COLOR10", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("COLOR10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SIZE10", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbMain.Columns("SIZE10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("SKOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("SKOSU10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("4KOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("4KOSU10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("3KOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("3KOSU10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("2KOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("2KOSU10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("1KOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("1KOSU10").DefaultValue = 0
        ModSK5103_Main.gdtbMain.Columns.Add("ZKOSU10", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbMain.Columns("ZKOSU10").DefaultValue = 0

        '総説数 2015.12.05
        ModSK5103_Main.gdtbMain.Columns.Add("SSDATE", Type.GetType("System.Int32"))
        ' SSDATE is declared in gdtbSub as well, with the same Int32 type and 0 default, so a
        ' value copied between the two tables needs no conversion.
        ModSK5103_Main.gdtbMain.Columns("SSDATE").DefaultValue = 0

        '------------------------------------------------------------
        '１商品１レコード作成用
        ModSK5103_Main.gdtbMAINSub.Clear()

        ' Four elements (0 to 3) give the key SUB+HINBAN+COLOR+SIZE. The same SUB/HINBAN pair may
        ' therefore appear once for each color/size combination, while repeating a full
        ' combination raises a constraint error.
        Dim pfcolMainSub(3) As DataColumn      'プライマリーキー定義用

        '定義
        'プライマリーキーを登録
        pfcolMainSub(0) = ModSK5103_Main.gdtbMAINSub.Columns.Add("SUB", GetType(Int32))
        ModSK5103_Main.gdtbMAINSub.Columns("SUB").DefaultValue = 0

        pfcolMainSub(1) = ModSK5103_Main.gdtbMAINSub.Columns.Add("HINBAN", GetType(String))
        ModSK5103_Main.gdtbMAINSub.Columns("HINBAN").DefaultValue = ""

        pfcolMainSub(2) = ModSK5103_Main.gdtbMAINSub.Columns.Add("COLOR", GetType(Int32))
        ModSK5103_Main.gdtbMAINSub.Columns("COLOR").DefaultValue = 0

        pfcolMainSub(3) = ModSK5103_Main.gdtbMAINSub.Columns.Add("SIZE", GetType(Int32))
        ModSK5103_Main.gdtbMAINSub.Columns("SIZE").DefaultValue = 0

        ModSK5103_Main.gdtbMAINSub.PrimaryKey = pfcolMainSub

        'レコード登録
        ModSK5103_Main.gdtbMAINSub.Columns.Add("COUNT", GetType(Int32))
        ModSK5103_Main.gdtbMAINSub.Columns("COUNT").DefaultValue = 0

    End Sub

    '==========================================================================================
    ' SUB処理
    '==========================================================================================
    Private Sub subSubDataTable_Set()
        ' Three elements key gdtbSub on TENPO+HINBAN+JAN, while SUB is a plain column here, so
        ' unlike in gdtbMain one SUB value may occur under many keys.
        Dim pfcolmain(2) As DataColumn      'プライマリーキー定義用
        'クリア
        ModSK5103_Main.gdtbSub.Clear()

        '定義
        'プライマリーキーを登録
        pfcolmain(0) = ModSK5103_Main.gdtbSub.Columns.Add("TENPO", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbSub.Columns("TENPO").DefaultValue = 0
        pfcolmain(1) = ModSK5103_Main.gdtbSub.Columns.Add("HINBAN", Type.GetType("System.String"))
        ModSK5103_Main.gdtbSub.Columns("HINBAN").DefaultValue = ""
        ' JAN is Int64 because a 13-digit value, the JAN code length, exceeds Int32's maximum of
        ' 2,147,483,647, and the default 0 is converted to Int64 0.
        pfcolmain(2) = ModSK5103_Main.gdtbSub.Columns.Add("JAN", Type.GetType("System.Int64"))
        ModSK5103_Main.gdtbSub.Columns("JAN").DefaultValue = 0
        ModSK5103_Main.gdtbSub.PrimaryKey = pfcolmain

        'レコード登録
        ModSK5103_Main.gdtbSub.Columns.Add("SUB", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbSub.Columns("SUB").DefaultValue = 0

        ModSK5103_Main.gdtbSub.Columns.Add("SSDATE", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbSub.Columns("SSDATE").DefaultValue = 0
    End Sub

    '==========================================================================================
    ' 商品番号別DataTable作成（共通）
    '==========================================================================================
    Private Sub subHinbanDataTable_Set()
        ' The key SUB+HINBAN is the same as gdtbMain's, so Rows.Find with the same two values in
        ' the same order finds the matching row in either table.
        Dim pfcolmain(1) As DataColumn      'プライマリーキー定義用

        'クリア
        ModSK5103_Main.gdtbHinban.Clear()

        '定義
        'プライマリーキーを登録
        pfcolmain(0) = ModSK5103_Main.gdtbHinban.Columns.Add("SUB", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("SUB").DefaultValue = 0
        pfcolmain(1) = ModSK5103_Main.gdtbHinban.Columns.Add("HINBAN", Type.GetType("System.String"))
        ModSK5103_Main.gdtbHinban.Columns("HINBAN").DefaultValue = ""

        ModSK5103_Main.gdtbHinban.PrimaryKey = pfcolmain

        'レコード登録
        ModSK5103_Main.gdtbHinban.Columns.Add("URKEI", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbHinban.Columns("URKEI").DefaultValue = 0
        ModSK5103_Main.gdtbHinban.Columns.Add("KOSU", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbHinban.Columns("KOSU").DefaultValue = 0
        ModSK5103_Main.gdtbHinban.Columns.Add("DKEI", Type.GetType("System.Decimal"))
        ModSK5103_Main.gdtbHinban.Columns("DKEI").DefaultValue = 0

        ' Of the tables set here, only gdtbHinban has LANK, an Int32 that defaults to 0, so a row
        ' whose LANK is never assigned reads 0 rather than DBNull.
        ModSK5103_Main.gdtbHinban.Columns.Add("LANK", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("LANK").DefaultValue = 0

        ModSK5103_Main.gdtbHinban.Columns.Add("MAKER", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("MAKER").DefaultValue = 0

        ModSK5103_Main.gdtbHinban.Columns.Add("BUMON", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("BUMON").DefaultValue = 0

        ModSK5103_Main.gdtbHinban.Columns.Add("BUMON_M", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("BUMON_M").DefaultValue = 0

        ModSK5103_Main.gdtbHinban.Columns.Add("BUMON_S", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban.Columns("BUMON_S").DefaultValue = 0

    End Sub

    '==========================================================================================
    ' 商品番号ごとDataTable作成（メーカ商品用）
    '==========================================================================================
    Private Sub subHinban_MFDataTable_Set()
        ' The key MAKER+HINBAN lets one HINBAN appear once per MAKER, and KIKAKCD1 is the single
        ' Int32 value kept for each pair.
        Dim pfcolmain(1) As DataColumn      'プライマリーキー定義用

        'クリア
        ModSK5103_Main.gdtbHinban_MF.Clear()

        '定義
        'プライマリーキーを登録
        pfcolmain(0) = ModSK5103_Main.gdtbHinban_MF.Columns.Add("MAKER", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban_MF.Columns("MAKER").DefaultValue = 0

        pfcolmain(1) = ModSK5103_Main.gdtbHinban_MF.Columns.Add("HINBAN", Type.GetType("System.String"))
        ModSK5103_Main.gdtbHinban_MF.Columns("HINBAN").DefaultValue = ""

        ModSK5103_Main.gdtbHinban_MF.PrimaryKey = pfcolmain

        'レコード登録
        ModSK5103_Main.gdtbHinban_MF.Columns.Add("KIKAKCD1", Type.GetType("System.Int32"))
        ModSK5103_Main.gdtbHinban_MF.Columns("KIKAKCD1").DefaultValue = 0

    End Sub

    '==========================================================================================
    ' 規格別DataTable作成（共通）
    '==========================================================================================
    Private Sub subKIKAK_MFDataTable_Set()

    End Sub

    '========================================================================================
    ' プレビュー前処理
    '========================================================================================
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        '----------------------------------------
        '初期処理
        '----------------------------------------
        Dim pfrmPreview As New mFrmRptPrint    'プレビューフォームCLASS

        Dim pfrmSetting As FrmSK5103_設定

        ' Inside this With a leading dot means gFrmプリント範囲, except within the nested With
        ' gobjCommDB blocks, where the dot means gobjCommDB; that is why those blocks spell out
        ' gFrmプリント範囲.CntFP in full.
        With ModSK5103_Main.gFrmプリント範囲

            ' Before any action the progress values are set to 20 and 0 and the message is
            ' emptied. In this method every assignment to mcntFPstrMsg is followed by
            ' cntsubFP_Disp(5), so a new message should keep that pairing.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' There is no Case Else, so a value of e that matches none of the constants gets only
            ' the display reset above; the preview form created at the top is shown only by the
            ' three paths that reach ShowDialog.
            Select Case e
                '----------------------------------------
                '設定画面表示
                Case C_F設定

                    ' The settings form is modal, so cntsubFP_Disp(1) below runs only after the
                    ' user closes it.
                    pfrmSetting = New FrmSK5103_設定
                    pfrmSetting.ShowDialog()
                    pfrmSetting = Nothing

                    Call .CntFP.cntsubFP_Disp(1)

                    '----------------------------------------
                    '終了
                Case C_F終了

                    ' The value is copied out of the print-range form before either form is
                    ' closed, and then the print-range form closes first and this form second.
                    glngIni担当者 = .glngIni担当者

                    Call .Close()
                    Call Me.Close()

                    '----------------------------------------
                    '帳票１
                Case C_F印刷

                    ' Each output case repeats the same gate: the condition check and then the
                    ' data fetch must both return True before gdtbMain's row count is tested. A
                    ' False from either does nothing more, except in the PDF case, where a failed
                    ' fetch empties the message.
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            ' With zero rows no output runs, and message 15 is shown only when
                            ' FncGET_MSG(15, 15) returns True, so a failed lookup skips the box
                            ' without notice.
                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) = True Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If
                            Else
                                ' gintPrintType is set just before the preview opens and differs
                                ' by path: 1 here, 2 for the second report and 3 for PDF. The form
                                ' is disposed and released as soon as ShowDialog returns.
                                gintPrintType = 1
                                pfrmPreview.ShowDialog()
                                pfrmPreview.Dispose()
                                pfrmPreview = Nothing
                            End If
                        End If
                    End If

                    '----------------------------------------
                    '帳票２
                Case C_F即印刷

                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) = True Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If
                            Else
                                ' Message 24 is set before the modal preview and message 25 after
                                ' it returns, and Refresh repaints CntFP at once, before
                                ' ShowDialog is entered.
                                gintPrintType = 2

                                With gobjCommDB
                                    ' If this lookup fails, mcntFPstrMsg keeps the empty value set
                                    ' at the start of the method.
                                    If .FncGET_MSG(24, 24) = True Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                .CntFP.cntsubFP_Disp(5)
                                Call .CntFP.Refresh()
                                pfrmPreview.ShowDialog()
                                pfrmPreview.Dispose()
                                pfrmPreview = Nothing

                                With gobjCommDB
                                    If .FncGET_MSG(25, 25) = True Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                .CntFP.cntsubFP_Disp(5)
                            End If
                        End If
                    End If

                    '-----------------------------------
                    'ＰＤＦ出力
                Case C_FＰＤＦ

                    ' intRtn receives the return value of fncPDFFile_Out, and only 0 leads on to
                    ' the preview.
                    Dim intRtn As Integer

                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) = True Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If
                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(28, 28) = True Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                                ' A return of 0 opens the preview with gintPrintType 3. Any other
                                ' value ends the case with message 28 still set, because nothing
                                ' on that path resets it.
                                intRtn = fncPDFFile_Out()

                                If intRtn = 0 Then

                                    gintPrintType = 3
                                    pfrmPreview.ShowDialog()
                                    pfrmPreview.Dispose()
                                    pfrmPreview = Nothing
                                Else
                                    ' Exit Select leaves only the Case.
                                    Exit Select
                                End If
                            End If
                        Else
                            ' Only this case empties the message when the data fetch returns
                            ' False; the other output cases leave it as it was.
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""

                            .CntFP.cntsubFP_Disp(5)
                            Exit Select
                        End If
                    End If

                    '----------------------------------------
                    'ＣＳＶ出力
                Case C_FＣＳＶ

                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) = True Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If
                            Else
                                ' After subＣＳＶ書出処理 returns, the message is emptied and
                                ' redisplayed; CSV output sets no gintPrintType and opens no
                                ' preview.
                                subＣＳＶ書出処理()
                                .CntFP.mcntFPstrMsg = ""
                                .CntFP.cntsubFP_Disp(5)
                            End If
                        End If
                    End If

            End Select

        End With
    End Sub

End Class
