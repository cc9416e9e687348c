' Stand-in for clsCommDB, the retail system's common library: the settings file, the
' (stand-in) database connection, messages, the CSV/PDF save dialog and CSV lines, the print
' sequence and the log. It also holds the constants the report imports (cls共通定数).
Option Strict On

Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>The common settings file, INI\MATE_初期設定.xml.</summary>
    Public Class cls初期設定
        Public Xml会社 As String = "0"
        Public Xml店舗 As String = "0"
        Public Xml名称 As String = ""
        Public Xml端末 As String = "0"
        Public Xml端末名称 As String = ""
        Public Xml担当者 As String = "0"
        Public Xml複数起動 As String = "0"
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String = ""
        Public XmlCSV_READ_PATHLast As String = ""
        Public XmlCSV_READ_Last As String = "0"
        Public XmlCSV_WRITE_PATH As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlCSV_WRITE_Last As String = "0"
        Public XmlEXCEL_PATH As String = ""
        Public XmlPDF_PATH As String = ""
        Public XmlLOG_PATH As String = ""
        Public XmlLOG As String = ""
        Public Xml端末Level As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlメンテMode As String = "0"
        Public Xml実行チェック As String = "0"
        Public XmlSuperPassWord As String = "0"
        Public XmlPrintNo As String = "0"
        Public Xml検索 As String = "0"
        Public Xml処理店舗 As String = "0"
        Public Xmlプリンター As String = ""
        Public Xml週開始曜日 As String = "0"
        Public Xml下代表示 As String = "0"
        Public XmlTotalPage As String = "0"
    End Class

    Public Class mclsCommDB

        Public Const SETTINGS_FILE As String = "MATE_初期設定.xml"
        Private Shared ReadOnly mSJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        Public mstrPATH As String = ""
        Public Xml初期設定 As New cls初期設定
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer

        Private ReadOnly Property SettingsFile() As String
            Get
                Return Path.Combine(Path.Combine(mstrPATH, "INI"), SETTINGS_FILE)
            End Get
        End Property

        Public Function pfc共通開始() As Boolean
            Try
                Using sr As New StreamReader(SettingsFile, Encoding.UTF8)
                    Xml初期設定 = DirectCast(New XmlSerializer(GetType(cls初期設定)).Deserialize(sr), cls初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub psb共通終了()
            Using sw As New StreamWriter(SettingsFile, False, Encoding.UTF8)
                Call New XmlSerializer(GetType(cls初期設定)).Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Loads the stand-in database named by Xmlオラクル, beside the program.</summary>
        Public Function pfcDBOpen() As Boolean
            Dim strFile As String = Path.Combine(mstrPATH, Xml初期設定.Xmlオラクル & ".xml")
            If Not StandIn.MateDB.Open(strFile) Then Return False
            StandIn.MateDB.Settings = Xml初期設定
            mcnnMate.ConnectionString = "Data Source=" & Xml初期設定.Xmlオラクル
            Return True
        End Function

        Public Sub pfcGetSysdate()
            Dim dtmNow As Date = Now
            mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
            mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
        End Sub

        ''' <summary>Takes the next print sequence number and keeps the counter in the database.</summary>
        Public Sub pfcGetRrinrSEQ_999()
            Dim tbl As DataTable = StandIn.MateDB.Table("SEQ")
            Dim rows() As DataRow = tbl.Select("KAISYA = " & CInt(Xml初期設定.Xml会社))
            Dim row As DataRow
            If rows.Length = 0 Then
                row = tbl.NewRow
                row("KAISYA") = CInt(Xml初期設定.Xml会社)
                row("PRINTSEQ") = 0
                tbl.Rows.Add(row)
            Else
                row = rows(0)
            End If
            mintPrintSEQ_999 = CInt(row("PRINTSEQ")) + 1
            row("PRINTSEQ") = mintPrintSEQ_999
            StandIn.MateDB.Save()
        End Sub

        Public Function FncGET_MSG(ByVal intMsgNo As Integer, ByVal intMsgNo2 As Integer) As Boolean
            Dim rows() As DataRow = StandIn.MateDB.Rows("MSG", "MSGNO = " & intMsgNo)
            If rows.Length = 0 Then Return False
            mstrMsg_1 = CStr(rows(0)("MSG"))
            Return True
        End Function

        ''' <summary>The save dialog for a CSV or PDF file. Status 0 chosen, 1 cancelled,
        ''' 2 the file exists and can't be written, 9 another error.</summary>
        Public Sub pfcCSV_Write_Main()
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Exit Sub
                    End If
                    Dim strFile As String = dlg.FileName
                    If Not strFile.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                        strFile &= mstrCSV_Write_Filter_Chk
                    End If
                    If File.Exists(strFile) Then
                        Try
                            File.Open(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                        Catch ex As IOException
                            mintCSV_Write_Status = 2
                            Exit Sub
                        Catch ex As UnauthorizedAccessException
                            mintCSV_Write_Status = 2
                            Exit Sub
                        End Try
                    End If
                    mstrCSV_Write_File_Name = strFile
                    mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
                    mintCSV_Write_Status = 0
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>Writes one line (Shift_JIS, CRLF) to the chosen file; a new file unless
        ''' blnAppend.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strLine As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mSJIS)
                    sw.Write(strLine)
                    If Not strLine.EndsWith(vbCrLf) Then sw.Write(vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub psbログ出力(ByVal strText As String)
            Dim strDir As String = Xml初期設定.XmlLOG_PATH
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, "SK5103.log"), Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf, Encoding.UTF8)
        End Sub

    End Class

    ''' <summary>The constants that the report imports.</summary>
    Public Class cls共通定数
        Public Const cnst印字するとき As Integer = 1
        Public Const cnst全店舗 As Integer = 99999
        ' VB reads the full-width parentheses of cnst自由選択（…） as an index, so the two
        ' free-selection flags are an array indexed by these two names.
        Public Shared ReadOnly cnst自由選択() As Integer = {10, 11}
        Public Const 複数選択 As Integer = 0
        Public Const NNSまとめ業態コード As Integer = 1
        Public Const cnt開始位置 As Integer = 0
        Public Const cnt店舗 As Integer = 1
        Public Const cnt年月 As Integer = 2
        Public Const cnt日付 As Integer = 3
        Public Const cnt大分類 As Integer = 4
        Public Const cnt分類 As Integer = 5
        Public Const cnt部門 As Integer = 6
        Public Const cnt仕入先 As Integer = 7
        Public Const cntメーカー As Integer = 8
        Public Const cnt商品 As Integer = 9
        Public Const cnt得意先 As Integer = 10
        Public Const cnt担当者 As Integer = 11
        Public Const cntクラス As Integer = 12
        Public Const cnt委託 As Integer = 13
        Public Const cntレポート As Integer = 14
        Public Const cntレジ As Integer = 15
        Public Const cnt品番 As Integer = 16
        Public Const cntカラー As Integer = 17
        Public Const cntサイズ As Integer = 18
        Public Const cnt季節 As Integer = 19
        Public Const cnt年月日 As Integer = 20
        Public Const cnt年月日２ As Integer = 21
        Public Const cnt年月日３ As Integer = 22
        Public Const cnt年月日４ As Integer = 23
    End Class

End Namespace
