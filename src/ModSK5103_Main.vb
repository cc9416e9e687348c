' Holds the program-wide state: settings fields, shared DataTables used as in-memory lookup
' caches, one shared instance each of several business objects and forms, display colours, and
' integer codes for keys, search items and their from/to slots. The name lookups find a code's NM
' text by primary-key search in those DataTables and return an empty string when nothing matches.
' fncBumon_Nm_Get hands off to fncKIKAK_Nm_Get when a second code is given. Each lookup table
' needs its PrimaryKey set before a lookup runs on it, or Find throws. The My namespace parts
' supply a ResourceManager built on first use and a shared settings object that can save itself at
' shutdown.
Imports System.Data.OracleClient

Module ModSK5103_Main
    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "SK5103"

#Region "変数"

    ''' <summary>
    ''' No method of this module writes these settings fields, so until other code assigns them they
    ''' hold their type defaults: 0, False or Nothing. gintIni会社 is read by SubHINBAN_Get as the
    ''' company key.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gbln表示完了 As Boolean
    Public gintPrintType As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintInS_Date As Integer
    Public gintInE_Date As Integer
    Public gintS_Date As Integer
    Public gintE_Date As Integer
    Public bln処理 As Boolean
    Public GstrSSDate As String
    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String
    ''' <summary>
    ''' Starts as IntPtr.Zero until assigned.
    ''' </summary>
    Public gHandle As IntPtr
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gintRbnFlag5 As Integer
    Public gintRbnFlag6 As Integer
    Public gintRbnFlag7 As Integer
    Public gintRbnFlag8 As Integer
    Public mblnFromTo As Boolean
    ''' <summary>
    ''' An array bound is the highest index, so gPara基本明細(20) has 21 elements, 0 to 20. The same
    ''' reading applies to every array in this module.
    ''' </summary>
    Public gPara基本明細(20) As Frm集計明細.mFrm集計明細.基本項目
    Public gpara明細明細(12) As Frm集計明細.mFrm集計明細.明細項目
    Public gpara取得明細(50) As Frm集計明細.mFrm集計明細.取得項目
    Public gparaソート明細(5) As Frm集計明細.mFrm集計明細.ソート項目
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    ''' <summary>
    ''' Indices 0 to 4, so the values 1 to 4 of C_ヘッダー1 to C_ヘッダー4 each fit as an index.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    ''' <summary>
    ''' Indices 0 to 2, which covers C_チェック1 and C_チェック2.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    ''' <summary>
    ''' Indices 0 to 3, which covers C_ラジオ1 to C_ラジオ3. It uses the same チェックボックス項目 element type as
    ''' the checkbox array.
    ''' </summary>
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    ''' <summary>
    ''' Indices 0 to 23 cover every search item code from C_店舗 = 1 up to the highest, C_年月日４ = 23.
    ''' </summary>
    Public gudt項目Data(23) As Frmプリント範囲.mFrmプリント範囲.項目

    ''' <summary>
    ''' Thirty separate header name fields rather than an array, so code must name each member
    ''' directly. In a new instance all of them are Nothing.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' A structure, so assigning one FromToData to another copies all four fields.
    ''' </summary>
    Public Structure FromToData
        Public strName As String
        Public strFrom As String
        Public strTo As String
        Public intToFlag As Integer
    End Structure

    Public Structure UriData
        Public intSub As Integer
        Public strHinban As String
        Public intColor As Integer
        Public intSize As Integer
        Public decZKosu As Decimal
        Public dec1Kosu As Decimal
        Public dec2Kosu As Decimal
        Public dec3Kosu As Decimal
        Public dec4KOSU As Decimal
        Public decSKosu As Decimal
        Public intCount As Integer
    End Structure

    ''' <summary>
    ''' UriData is a structure, so gItemData is held by value: copying it to a local and changing
    ''' the copy leaves gItemData unchanged.
    ''' </summary>
    Public gItemData As UriData

    ''' <summary>
    ''' Created without a connection string. OracleConnection.Open throws until ConnectionString is
    ''' set. The one connection serves the whole run.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' Each object is created once, when the module is first touched, and then reused. gobjHinban
    ''' keeps whatever SubHINBAN_Get set on it between calls.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSName As New clsSNAME.mclsSNAME
    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobjKikak As New clsKIKAK.mclsKIKAK
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理

    ''' <summary>
    ''' One instance of each, created with the module and reused for the whole run.
    ''' </summary>
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲


    ''' <summary>
    ''' Each output mode has a strong F colour and a paler B colour of a similar hue. For example,
    ''' 表示 pairs (40,255,40) with (190,255,190). All are opaque, since FromArgb with three values
    ''' sets alpha to 255.
    ''' </summary>
    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)
    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)

    Public gdtbMain As New DataTable
    Public gdtbSub As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbMAINSub As New DataTable
    Public gdtbKIKAK_MF As New DataTable
    Public gdtbHinban_MF As New DataTable

    ''' <summary>
    ''' Empty at start. The lookups below call DataRowCollection.Find on gdtbBumon, gdtbMaker,
    ''' gdtbcolor, gdtbsize and gdtbKikak, and Find throws MissingPrimaryKeyException unless the
    ''' table's PrimaryKey is set.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbClass As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSname As New DataTable
    Public gdtbcolor As New DataTable
    Public gdtbsize As New DataTable
    Public gdtbKikak As New DataTable
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel


    ''' <summary>
    ''' The values are not contiguous (1, 3, 5, 6, 7, 8, 12, 13, 17), so they cannot serve as dense
    ''' array indices.
    ''' </summary>
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17
    
    '検索対象項目
    Public Const C_店舗 = 1
    ''' <summary>
    ''' Constants declared without As take the type of their literal, Integer, so they mix with the
    ''' As Integer ones without conversion.
    ''' </summary>
    Public Const C_年月 = 2
    Public Const C_日付 = 3
    Public Const C_大分 = 4
    Public Const C_分類 = 5
    Public Const C_部門 = 6
    Public Const C_仕入先 = 7
    Public Const C_メーカー = 8
    Public Const C_商品 = 9
    Public Const C_得意先 = 10
    Public Const C_担当者 As Integer = 11
    ''' <summary>
    ''' 91 lies outside the 1 to 23 range, has no F or T pair below, and is beyond gudt項目Data's
    ''' highest index of 23.
    ''' </summary>
    Public Const C_担当者変更 As Integer = 91
    '基幹品名表示（MA_KIKAKU_MF参照）
    Public Const C_クラス = 12
    Public Const C_委託 = 13
    Public Const C_レポート = 14
    Public Const C_レジ = 15
    Public Const C_品番 = 16
    Public Const C_カラー = 17
    Public Const C_サイズ = 18
    Public Const C_季節 = 19
    Public Const C_年月日 = 20
    Public Const C_年月日２ = 21
    Public Const C_年月日３ = 22
    Public Const C_年月日４ = 23

    
    '検索対象F番号  (順不同)
    Public Const C_店舗F = 1
    ''' <summary>
    ''' Each item code n pairs with F number 2n-1 and T number 2n. For example, C_年月 = 2 gives C_年月F
    ''' = 3 and C_年月T = 4, and C_年月日４ = 23 gives 45 and 46.
    ''' </summary>
    Public Const C_年月F = 3
    Public Const C_日付F = 5
    Public Const C_大分F = 7
    Public Const C_分類F = 9
    Public Const C_部門F = 11
    Public Const C_仕入先F = 13
    Public Const C_メーカーF = 15
    Public Const C_商品F = 17
    Public Const C_得意先F = 19
    Public Const C_担当者F As Integer = 21
    '基幹品名表示（MA_KIKAKU_MF参照）
    Public Const C_クラスF = 23
    Public Const C_委託F = 25
    Public Const C_レポートF = 27
    Public Const C_レジF = 29
    Public Const C_品番F = 31
    Public Const C_カラーF = 33
    Public Const C_サイズF = 35
    Public Const C_季節F = 37
    Public Const C_年月日F = 39
    Public Const C_年月日２F = 41
    Public Const C_年月日３F = 43
    Public Const C_年月日４F = 45
  
  
    '検索対象T番号 (順不同)
    Public Const C_店舗T = 2
    ''' <summary>
    ''' Every T number is its matching F number plus one, e.g. C_店舗F = 1 and C_店舗T = 2. Keep the
    ''' pair in step when adding an item.
    ''' </summary>
    Public Const C_年月T = 4
    Public Const C_日付T = 6
    Public Const C_大分T = 8
    Public Const C_分類T = 10
    Public Const C_部門T = 12
    Public Const C_仕入先T = 14
    Public Const C_メーカーT = 16
    Public Const C_商品T = 18
    Public Const C_得意先T = 20
    Public Const C_担当者T As Integer = 22
    '基幹品名表示（MA_KIKAKU_MF参照）
    Public Const C_クラスT = 24
    Public Const C_委託T = 26
    Public Const C_レポートT = 28
    Public Const C_レジT = 30
    Public Const C_品番T = 32
    Public Const C_カラーT = 34
    Public Const C_サイズT = 36
    Public Const C_季節T = 38
    Public Const C_年月日T = 40
    Public Const C_年月日２T = 42
    Public Const C_年月日３T = 44
    Public Const C_年月日４T = 46
    
    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2
    
    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2
    Public Const C_ラジオ3 As Integer = 3
    
    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4
    
    ''' <summary>
    ''' This group starts at 0, unlike the other code groups, which start at 1.
    ''' </summary>
    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1
    
    ''' <summary>
    ''' These totals start at 0 and no method here resets them, so code that accumulates into them
    ''' must zero them before a new pass.
    ''' </summary>
    Public gint処理タイプ As Integer
    Public gdecTS_Kosu As Decimal
    Public gdecTS_Dkei As Decimal
    Public gdecTS_Ukei As Decimal
    Public gdecTU_Kosu As Decimal
    Public gdecTU_Dkei As Decimal
    Public gdecTU_URkei As Decimal
    Public gdecTZ_Kosu As Decimal
    Public gdecTZ_Dkei As Decimal
    Public gdecTZ_Ukei As Decimal
    ''' <summary>
    ''' A second, separate instance of the same type as gobj日付管理. State set through one is not seen
    ''' through the other.
    ''' </summary>
    Public g日付管理 As New cls共通.mCls日付管理
    ''' <summary>
    ''' Both zone arrays have 17 elements, indices 0 to 16.
    ''' </summary>
    Public gintZone_Count(16) As Integer
    Public gblnZone_Flag(16) As Boolean

    ''' <summary>
    ''' Seven elements each, indices 0 to 6. gdecUkeiT and gdecSoriT are separate scalars beside
    ''' them.
    ''' </summary>
    Public gdecUkeiS(6) As Decimal
    Public gdecSoriS(6) As Decimal
    Public gdecUkeiT As Decimal
    Public gdecSoriT As Decimal
    Public gdecTA_kin As Decimal
    Public gdecTA_ritu As Decimal

    Public gintTS_Date As Integer
    Public gintTE_Date As Integer

#End Region

#Region "共通処理"

    '**********************************
    ' 機能      : 部門名称を取得する。
    '
    ' 返り      : 部門名称
    ' 機能説明  : 接続先のMAINテーブルから部門名称を取得する
    ' 備考      :
    '**********************************
    Public Function fncBumon_Nm_Get(ByVal intCd_M As Integer, ByVal intCD_S As Integer) As String
        ' Starting at "" means a missed lookup returns an empty string, not Nothing. With intCD_S
        ' = 0 the name comes from gdtbBumon keyed by intCd_M alone. Otherwise it comes from
        ' fncKIKAK_Nm_Get(intCd_M, 1, intCD_S), so (5, 3) searches gdtbKikak for key (5, 1, 3).
        fncBumon_Nm_Get = ""

        '基幹品名表示
        If intCD_S = 0 Then
            ' Find takes one value per primary-key column, so gdtbBumon needs a single-column key.
            ' A key array of the wrong length makes Find throw.
            Dim strKey(0) As Object
            Dim drResults As DataRow

            ' 主キーをセット
            strKey(0) = intCd_M

            ' 主キーで検索
            drResults = gdtbBumon.Rows.Find(strKey)

            If Not drResults Is Nothing Then
                ' A DBNull NM becomes "" through ToString.
                fncBumon_Nm_Get = drResults("NM").ToString
            End If
        Else
            ' intCD_S is nonzero on this branch, so fncKIKAK_Nm_Get never takes its early exit
            ' from this call.
            fncBumon_Nm_Get = fncKIKAK_Nm_Get(intCd_M, 1, intCD_S)
        End If
    End Function

    ''' <summary>
    ''' Searches gdtbMaker on its single key column and returns NM, or "" when no row matches.
    ''' </summary>
    Public Function fncmaker_Nm_Get(ByVal intCd As Integer) As String
        fncmaker_Nm_Get = ""

        Dim strKey(0) As Object
        Dim drResults As DataRow


        ' 主キーをセット
        strKey(0) = intCd

        ' 主キーで検索
        drResults = gdtbMaker.Rows.Find(strKey)

        If Not drResults Is Nothing Then
            fncmaker_Nm_Get = drResults("NM").ToString
        End If
    End Function

    ''' <summary>
    ''' The order matters: clear gobjHinban, set the company from gintIni会社, then the maker and
    ''' hinban, and only then fetch. The return value of Fnc品番_Get is discarded, so anything it
    ''' found has to be read from gobjHinban's members afterwards.
    ''' </summary>
    Public Sub SubHINBAN_Get(ByVal intMaker As Integer, ByVal strCd As String)
        With gobjHinban
            .sub品番_Clear_All()
            .mintKAISYA = gintIni会社
            .mintMAKER = intMaker
            .mstrHINBAN = strCd
            .Fnc品番_Get()
        End With
    End Sub

    ''' <summary>
    ''' The same single-key NM lookup as fncmaker_Nm_Get, run against gdtbcolor. Returns "" on no
    ''' match.
    ''' </summary>
    Public Function fncColor_Nm_Get(ByVal intCd As Long) As String
        fncColor_Nm_Get = ""

        Dim strKey(0) As Object
        Dim drResults As DataRow


        ' 主キーをセット
        strKey(0) = intCd

        ' 主キーで検索
        drResults = gdtbcolor.Rows.Find(strKey)

        If Not drResults Is Nothing Then
            fncColor_Nm_Get = drResults("NM").ToString
        End If
    End Function

    ''' <summary>
    ''' The same single-key NM lookup, run against gdtbsize. Returns "" on no match.
    ''' </summary>
    Public Function fncSize_Nm_Get(ByVal intCd As Long) As String
        fncSize_Nm_Get = ""

        Dim strKey(0) As Object
        Dim drResults As DataRow


        ' 主キーをセット
        strKey(0) = intCd

        ' 主キーで検索
        drResults = gdtbsize.Rows.Find(strKey)

        If Not drResults Is Nothing Then
            fncSize_Nm_Get = drResults("NM").ToString
        End If
    End Function

    Public Function fncKIKAK_Nm_Get(ByVal intBUMON As Integer, _
                                    ByVal intKikakCD As Integer, _
                                    ByVal intKikakMEIS As Integer) As String
        fncKIKAK_Nm_Get = ""

        ' A zero third code returns "" without searching, so a gdtbKikak row with 0 in that key
        ' column is never reached through this function.
        If intKikakMEIS = 0 Then
            Exit Function
        Else
            ' The three key values go in the order intBUMON, intKikakCD, intKikakMEIS, so
            ' gdtbKikak's primary key must have exactly three columns in that order.
            Dim strKey(2) As Object
            Dim drResults As DataRow

            ' 主キーをセット
            strKey(0) = intBUMON
            strKey(1) = intKikakCD
            strKey(2) = intKikakMEIS

            ' 主キーで検索
            drResults = gdtbKikak.Rows.Find(strKey)

            If Not drResults Is Nothing Then
                fncKIKAK_Nm_Get = drResults("NM").ToString
            End If
        End If
    End Function
#End Region


   


    ''' <summary>
    ''' Declared outside the regions but still module-wide, shared like the fields above.
    ''' </summary>
    public gHeaderTitle as String

    Public gstrNameT As String
    Public gstrNameY As String

    Public gintRank_A as Integer
    Public gintRank_B as Integer
    Public gintMax As Integer

    Public gstrTENPO As String
    Public gstrKISETU As String

End Module

Namespace My.Resources
	
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
	Friend Module Resources
		
		''' <summary>
		''' Stays Nothing until ResourceManager is first read.
		''' </summary>
		Private resourceMan As Global.System.Resources.ResourceManager
		
		Private resourceCulture As Global.System.Globalization.CultureInfo
		
		'<summary>
		'  Returns the cached ResourceManager instance used by this class.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				' Built on first access without a lock, then reused. Lookups use the base name
				' SK5103.Resources in this assembly.
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SK5103.Resources", GetType(Resources).Assembly)
					resourceMan = temp
				End If
				Return resourceMan
			End Get
		End Property
		
		'<summary>
		'  Overrides the current thread's CurrentUICulture property for all
		'  resource lookups using this strongly typed resource class.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend Property Culture() As Global.System.Globalization.CultureInfo
			Get
				' Nothing by default, in which case ResourceManager lookups use the current
				' thread's UI culture.
				Return resourceCulture
			End Get
			Set
				resourceCulture = value
			End Set
		End Property
	End Module
End Namespace

Namespace My
	
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"),  _
	 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Partial Friend NotInheritable Class MySettings
		Inherits Global.System.Configuration.ApplicationSettingsBase
		
		''' <summary>
		''' Synchronized wraps the settings object so access to its properties is serialized across
		''' threads.
		''' </summary>
		Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)
		
#Region "My.Settings 自動保存機能"
#If _MyType = "WindowsForms" Then
		''' <summary>
		''' Records whether the Shutdown handler is attached, so it is added only once.
		''' </summary>
		Private Shared addedHandler As Boolean

		Private Shared addedHandlerLockObject As New Object

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
		Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
			' Saves only when the application is set to save settings on exit.
			If My.Application.SaveMySettingsOnExit Then
				My.Settings.Save()
			End If
		End Sub
#End If
#End Region
		
		Public Shared ReadOnly Property [Default]() As MySettings
			Get
				
#If _MyType = "WindowsForms" Then
				   ' Double-checked: the outer test skips the lock after the first call. The inner
				   ' test stops two threads that both passed the outer test from adding the
				   ' handler twice.
				   If Not addedHandler Then
						SyncLock addedHandlerLockObject
							If Not addedHandler Then
								AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
								addedHandler = True
							End If
						End SyncLock
					End If
#End If
				Return defaultInstance
			End Get
		End Property
	End Class
End Namespace

Namespace My
	
	<Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Friend Module MySettingsProperty
		
		<Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
		Friend ReadOnly Property Settings() As Global.SK5103.My.MySettings
			Get
				' Every My.Settings read goes through Default. In a Windows Forms build, the first
				' read is what attaches the save-on-shutdown handler.
				Return Global.SK5103.My.MySettings.Default
			End Get
		End Property
	End Module
End Namespace
