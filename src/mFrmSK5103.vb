' Runs a small, disabled start-up form that never takes input itself. Its Load event opens or
' reuses the database connection, hands it and the common DB object to the master lookup objects
' and sub-forms, copies the XML initial settings into globals, and reads the screen layout XML.
' Shown then fills the print-range dialog's header and function-key panels, attaches that dialog's
' events to handlers on this form, and opens it modally. When the dialog returns, this form closes
' itself. FormClosed then writes the operator, level and last CSV path back to the settings object
' and closes the connection only if Load opened it.
Option Strict On
Option Explicit On

Imports clsTENPO.mdlTENPO
Imports clsHINBAN.mdlHINBAN
Imports clsKIKAK.mdlKIKAK
Imports clsBUMON.mdlBUMON
Imports clsMAKER.mdlMAKER
Imports clsSNAME.mdlSNAME
Imports SK5103.ModSK5103_Main
Imports clsSYSTM.mdlSYSTM
Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports clsTANTO.mdlTANTO
Imports clsTANAKAN_SUB.mdlTANAKAN_SUB
Imports NnsTextBox


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmSK5103
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes the connection only in
    ''' that case, so a connection that was already open is left open for whoever opened it.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative to the start-up folder. The leading backslash lets subXml_画面定義_Read append it
    ''' directly to gstrAPL_PATH.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\SK5103_品番別ﾍﾞｽﾄﾗﾝｸ企画.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The layout XML is decoded as Shift_JIS, so a layout file saved in another encoding would
    ''' read with garbled Japanese text or fail to deserialize.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Filled by a successful deserialize in subXml_画面定義_Read. Shown reads its printer name, so
    ''' Shown needs a non-Nothing value here.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    Private serializer As New XmlSerializer(GetType(XmlData))

    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
    Private mTxtBox As NnsTextBox.NnsTextBox


    Private mintTag As Integer
    Private mstrCommand As String
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnKisetuFree_Get As Boolean = False


    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Application.Run pumps messages until this form closes. The work happens in Load and Shown,
    ''' and Shown closes the form after the dialog ends.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New mFrmSK5103)
    End Sub


    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'mFrmSK5103
        '
        Me.SuspendLayout()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmSK5103"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub


    ''' <summary>
    ''' Reached from the Close at the end of Shown and from the Close in the layout read's error
    ''' branch.
    ''' </summary>
    Private Sub mFrmSK5103_FormClosed(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        '終了処理
        'INIファイルへ追加記入
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' The operator is saved with format "00000" and the level with "0", e.g. operator 42
        ' becomes "00042" and level 3 becomes "3".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '全体共通終了処理
        gobjCommDB.psb共通終了()
        '2006.12.20　DB接続先、オラクル切り替えに対応
        If mblnDBOpen = True Then
            ' Closes the connection only if Load opened it (see mblnDBOpen).
            gobjCommDB.mcnnMate.Close()
        End If

        ' The globals are dropped after the connection is closed. Any later member access through
        ' them raises NullReferenceException.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjSName = Nothing
        gobjHinban = Nothing
        gobjKikak = Nothing
        gFrmMs_Get = Nothing

        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing


    End Sub


    Private Sub mFrmSK5103_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        'バージョン
        gstrVER = "Ver " & Me.ProductVersion

        'アプリケーションパス
        gstrAPL_PATH = Application.StartupPath

        '全体共通開始処理
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' pfc共通開始 must succeed before gobjCommDB is used any further. On failure End stops the
        ' process immediately.
        If gobjCommDB.pfc共通開始() = False Then

            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End

        End If

        ' The unqualified mcnnMate decides who owns the connection. If it is closed, gobjCommDB
        ' opens one and this form takes it over; if it is already open, gobjCommDB is given that
        ' connection so both refer to the same object.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then

                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End

            End If

            mcnnMate = gobjCommDB.mcnnMate

            '2006.12.20　DB接続先、オラクル切り替えに対応
            mblnDBOpen = True

        Else
            gobjCommDB.mcnnMate = mcnnMate
            '2006.12.20　DB接続先、オラクル切り替えに対応
            mblnDBOpen = False

        End If


        ' Each lookup object and each sub-form gets the same connection object, so all of them run
        ' their queries on one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjKikak.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate 'Frm集計項目の定義
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjKikak.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB


        ' The database date and time stored here are replaced further down by the local clock. The
        ' start stamp therefore ends up being the workstation's time.
        Call gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' CInt, CLng and CBool raise InvalidCastException when a setting string is empty or not
        ' numeric, and the exception leaves Load at that point.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)

        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)

        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)

        '2012.11.26
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        ' The total-page value read from the settings is always replaced by 1.
        gintIniTotalPage = 1

        ' Command() returns the raw argument text that follows the program name.
        mstrCommand = Command()
        ' Must run after gstrAPL_PATH is set, because the layout path is built from it.
        Call subXml_画面定義_Read()
        ' When the layout file can't be read, the form is closed and the shared objects released.
        If Me.IsDisposed Then Exit Sub

        ' The company number is placed in element 0 before fncシステム_get is called. The period start
        ' and closing day are then taken from that same element.
        Call gobjSystm.subシステム_Clear_All() ' システムクラスの全変数を初期化する。

        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        Call gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The date manager gets the week start day from the settings and the period start and
        ' closing day from the system record.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        '日付関連


        gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))
        gintSTART_Time = CInt(Format(Now, "HHmmss"))

        'ＲｅｐｏｒｔのＤａｔａＳｅｔ部分を記述

        Call subMainDataTable_Set()
        Call subSubDataTable_Set()
        Call subHinbanDataTable_Set()
        Call subHinban_MFDataTable_Set()
        Call subKIKAK_MFDataTable_Set()

    End Sub


    Private Sub mFrmSK5103_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' A form closed in Load (the layout file could not be read) shows nothing.
        If Me.IsDisposed Then Exit Sub

        Dim I As Integer


        '******************************************************************************
        AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_ShownGoEventHandler(AddressOf gFrmプリント範囲_ShownGo)
        ' Together with the line above, these lines route each dialog event to a handler on this
        ' form. They must be attached before ShowDialog, or events raised while the dialog opens
        ' would not reach them.
        AddHandler gFrmプリント範囲.Frmプリント範囲_Disp_New_Go, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Disp_New_GoEventHandler(AddressOf gFrmプリント範囲_Disp_New_Go)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Out, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_OutEventHandler(AddressOf gFrmプリント範囲_Out)    'Frmプリント範囲起動処理
        AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_TxtInEventHandler(AddressOf gFrmプリント範囲_TxtIn)    'Frmプリント範囲起動処理
        AddHandler gFrmプリント範囲.Frmプリント範囲_Lost, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_LostEventHandler(AddressOf gFrmプリント範囲_Lost)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Got, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_GotEventHandler(AddressOf gFrmプリント範囲_Got)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Txtchg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_TxtchgEventHandler(AddressOf gFrmプリント範囲_TxtChg)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn1Chg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Rbn1ChgEventHandler(AddressOf gFrmプリント範囲_Rbn1Chg)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn2Chg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Rbn2ChgEventHandler(AddressOf gFrmプリント範囲_Rbn2Chg)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn3Chg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Rbn3ChgEventHandler(AddressOf gFrmプリント範囲_Rbn3Chg)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk1Chg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Chk1ChgEventHandler(AddressOf gFrmプリント範囲_Chk1Chg)
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk2chg, New Frmプリント範囲.mFrmプリント範囲.Frmプリント範囲_Chk2chgEventHandler(AddressOf gFrmプリント範囲_Chk2Chg)

        ' The dialog is given the same relative layout path as this form.
        gFrmプリント範囲.mstr画面定義_File = mstr画面定義_File

        '*************************************
        ReDim gFrmプリント範囲.gudtCommandData(gudtCommandData.Length)
        ' Assigning the array makes the dialog's field refer to the module's own array. Changes
        ' made through either name are seen by both, and the same holds for the three arrays that
        ' follow.
        gFrmプリント範囲.gudtCommandData = gudtCommandData
        ReDim gFrmプリント範囲.gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
        gFrmプリント範囲.gudtチェックボックス項目Data = gudtチェックボックス項目Data
        ReDim gFrmプリント範囲.gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
        gFrmプリント範囲.gudtラジオボックス項目Data = gudtラジオボックス項目Data
        ReDim gFrmプリント範囲.gudt項目Data(gudt項目Data.Length)
        gFrmプリント範囲.gudt項目Data = gudt項目Data

        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
        gFrmプリント範囲.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

        '******************************************************************************

        gFrmプリント範囲.CntHP.mcntHP_Init()

        ' Header slots 0 to 8 hold title, name, version, then label/value pairs for shop, terminal
        ' and operator.
        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = gHeaderTitle
        gFrmプリント範囲.CntHP.mcntHP_NAME(1) = gstrName
        gFrmプリント範囲.CntHP.mcntHP_NAME(2) = gstrVER
        gFrmプリント範囲.CntHP.mcntHP_NAME(3) = "店舗番号:"
        gFrmプリント範囲.CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        gFrmプリント範囲.CntHP.mcntHP_NAME(5) = "端末番号:"
        gFrmプリント範囲.CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        gFrmプリント範囲.CntHP.mcntHP_NAME(7) = "担当者:"  '2011.08.07
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

        ' Slot 11 is set only when the layout names a printer. Otherwise it keeps whatever
        ' mcntHP_Init left there.
        If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then       '2012.12.11
            gFrmプリント範囲.CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター '2011.10.21
        End If   '2012.11.12

        gFrmプリント範囲.CntHP.mcntHP_Disp()

        gFrmプリント範囲.CntFP.mcntFP_Init()

        ' Each key is described by an enable flag, a key label, a caption and back/fore colours.
        ' Key 9 is addressed by its number, the others through the C_F constants.
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(0) = True
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F終了) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F終了) = "終了"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F終了) = Color.Black         '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F中止) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F中止) = "中止"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F中止) = Color.Red           '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F印刷) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示           '2012.08.07
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示           '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F即印刷) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字        '2012.08.07
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ        '2012.08.07
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ        '2012.08.07
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(9) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(9) = "F9"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(9) = "再分析"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ        '2012.08.07
        gFrmプリント範囲.CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F実行) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F実行) = "実行"

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F実行) = Color.White
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F実行) = Color.Black        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F担当) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "                '2012.06.21
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"                      '2012.08.07   

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F担当) = Color.Black        '2013.05.13
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(C_F設定) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "             '2012.06.21
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(C_F設定) = "設定"                        '2012.08.07

        gFrmプリント範囲.CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(C_F設定) = Color.Black        '2013.05.13


        ' Copies the panel's enable flags for keys 1 to 24 into the dialog's Fkey array. Index 0
        ' is not copied.
        For I = 1 To 24
            gFrmプリント範囲.Fkey(I) = gFrmプリント範囲.CntFP.mcntFPintF_FUNC(I)
        Next I
        ' The key panel is drawn from the panel flags set above, before the overrides below.
        gFrmプリント範囲.CntFP.cntsubFP_Disp(1)

        gFrmプリント範囲.mblnChk_Cancel = False

        ' The operator slot is redrawn zero-padded: 42 first shows as "42" under "####0", then as
        ' "00042".
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        gFrmプリント範囲.CntHP.mcntHP_Disp()

        ' These final Fkey values replace the copied ones before subFkey_Function is called. For
        ' example, 中止, 担当 and 設定 end up True although their panel flags were set False, and 実行
        ' stays False.
        gFrmプリント範囲.Fkey(C_F終了) = True
        gFrmプリント範囲.Fkey(C_F中止) = True
        gFrmプリント範囲.Fkey(C_F印刷) = True
        gFrmプリント範囲.Fkey(C_F即印刷) = True
        gFrmプリント範囲.Fkey(C_FＰＤＦ) = True
        gFrmプリント範囲.Fkey(C_FＣＳＶ) = True
        gFrmプリント範囲.Fkey(C_F実行) = False
        gFrmプリント範囲.Fkey(C_F担当) = True
        gFrmプリント範囲.Fkey(C_F設定) = True
        gFrmプリント範囲.subFkey_Function()


        ' The processing type is decided before the master names and radio defaults are set.
        Call subCommand_処理()

        Call SubMaster_NM_Set()
        ' Default radio selections are set after SubMaster_NM_Set and before the dialog is shown.
        gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True
        gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
        gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True

        gbln表示完了 = False

        ' Modal: this line blocks until the dialog closes, and the attached handlers run while it
        ' is open.
        gFrmプリント範囲.ShowDialog()


        ' Closing here runs FormClosed, which saves the settings and releases the shared objects.
        ' The form is enabled first: Mono ignores Close on a disabled form.
        Me.Enabled = True
        Me.Close() '---'2012.02.22

    End Sub


    Private Sub subCommand_処理()


        ' Entry 1 of the command data picks the type. Empty gives 0; otherwise Val reads the
        ' leading number, e.g. "2" gives 2, "3x" gives 3 and "x" gives 0.
        If gudtCommandData(1).mstrConnand = "" Then
            '定番仕入先
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrConnand))
        End If

    End Sub


    Private Sub subXml_画面定義_Read()
        Dim fs As StreamReader


        ' The start-up folder plus the relative path gives the full layout file name.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) = True Then
            ' The reader is opened outside the Try, so an exception while opening the file is not
            ' handled by the Catch below.
            fs = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = DirectCast(serializer.Deserialize(fs), XmlData)
                fs.Close()

                ' The mapping runs inside the Try, so an exception from it also ends in the
                ' message-and-close branch.
                Call subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    ' Message 90/90 is shown only if its lookup succeeds. The form closes either
                    ' way.
                    If .FncGET_MSG(90, 90) = True Then

                        MsgBox(.mstrMsg_1)

                    End If
                End With
                fs.Close()
                ' Mono ignores Close on a disabled form.
                Me.Enabled = True
                Me.Close()
                Exit Sub
            End Try
        Else

            ' A missing layout file is handled by subXML_NoFile, after which the same mapping step
            ' runs.
            Call subXML_NoFile() '2014.08.05

            Call subXml_to_項目Data()
        End If

    End Sub


End Class
