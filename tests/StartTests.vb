' The start and exit jobs: settings, layout file, system record, the print-range screen, F1.
Option Strict On
Imports System.Reflection
Imports System.Xml.Linq
Imports PrintRange = Frmプリント範囲.mFrmプリント範囲

Public Class StartTests

    Private ReadOnly LayoutFile As String = Path.Combine(Kit.Dir, "INI", "SK5103_品番別ﾍﾞｽﾄﾗﾝｸ企画.xml")

    Private Shared Function Shown() As TestStep
        Return S("print-range screen", Function() gbln表示完了 AndAlso Open(Of PrintRange)() IsNot Nothing, Sub() Return)
    End Function

    ' No layout file: the default is written and its items reach the screen; the settings and
    ' the system record are read.
    Public Sub TestStartWritesDefaultLayout()
        Check(Not File.Exists(LayoutFile), "no layout file before the start")
        Run(Shown(), S("checks, then F1", Function() True,
            Sub()
                Dim frm As PrintRange = Open(Of PrintRange)()
                Check(File.Exists(LayoutFile), "the default layout is written")
                Equal("8", frm.txtレポートFrom.Text, "表示数")
                Equal(Format(Now, "yyyy/MM/dd"), frm.txt日付From.Text, "基準日付")
                Equal(10, frm.gudt項目Data(6).mintFlag, "アイテム is a check list")
                Equal("品番別ﾍﾞｽﾄﾗﾝｷﾝｸﾞ(企画)", frm.CntHP.mcntHP_NAME(0), "title")
                Equal("00001", frm.CntHP.mcntHP_NAME(8), "staff")
                Equal(1, gintIni会社, "company from the settings")
                Equal(1234, gintIniSuperPassWord, "super password from the settings")
                Equal(3, gobj日付管理.mint期首, "first month from the system record")
                Equal(20, gobj日付管理.mint締日, "closing day from the system record")
                Press(frm, Keys.F1)
            End Sub))
        Dim doc As XDocument = XDocument.Load(LayoutFile)
        Check(doc.Root.Element("Xmlレポート").Value.Contains(",表示数 :"), "the layout file holds the default rows")
    End Sub

    ' A layout edited by hand (an item moved, a flag changed, a printer named) is what the screen
    ' shows.
    Public Sub TestStartReadsEditedLayout()
        Dim main As New mFrmSK5103
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(mFrmSK5103).GetField("mstrXml画面定義_File", flags).SetValue(main, LayoutFile)
        GetType(mFrmSK5103).GetMethod("subXML_NoFile", flags).Invoke(main, Nothing)
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim layout As String = File.ReadAllText(LayoutFile, enc)
        layout = layout.Replace("表示数 :   ,0001,015,0220,0470", "表示数 :   ,0001,015,0600,0470")
        layout = layout.Replace("仕入先*:     ,0000", "仕入先*:     ,0001")
        layout = layout.Replace("<Xmlプリンター />", "<Xmlプリンター>PDF</Xmlプリンター>")
        File.WriteAllText(LayoutFile, layout, enc)
        Run(Shown(), S("checks, then F1", Function() True,
            Sub()
                Dim frm As PrintRange = Open(Of PrintRange)()
                Equal(600, frm.gudt項目Data(14).mintPosX, "moved item")
                Check(frm.txtレポートFrom.Left >= 600, "表示数 box at its new place")
                Check(frm.txt仕入先From.Visible, "仕入先 shown once its flag is on")
                Equal("PDF", frm.CntHP.mcntHP_NAME(11), "printer in the header")
                Press(frm, Keys.F1)
            End Sub))
    End Sub

    ' A layout file that can't be read: message 90, then the program closes, without a crash in
    ' the rest of the start.
    Public Sub TestStartWithUnreadableLayout()
        File.WriteAllText(LayoutFile, "<XmlData>")
        Run(CloseMsgBox())
        Equal(Msg(90), Messages.Single(), "message")
        Check(gobjCommDB Is Nothing, "the program closed")
    End Sub

    ' F1 ends the program and writes the staff, the staff level and the last CSV folder back.
    Public Sub TestExitWritesSettings()
        Run(Shown(), S("F1", Function() True,
            Sub()
                Dim frm As PrintRange = Open(Of PrintRange)()
                frm.glngIni担当者 = 2
                gintIni担当Level = 5
                gstrIniCSV_WRITE_PATHLast = "/tmp/last"
                Press(frm, Keys.F1)
            End Sub))
        Equal("00002", Setting("Xml担当者"), "staff")
        Equal("5", Setting("Xml担当Level"), "staff level")
        Equal("/tmp/last", Setting("XmlCSV_WRITE_PATHLast"), "last CSV folder")
    End Sub

    ' A missing settings file or database ends the start with the program's own message.
    Public Sub TestStartWithoutSettings()
        File.Delete(SettingsFile)
        ExpectEnd(Sub() Equal("プログラム開始できませんでした。強制終了いたします。", Messages.Single(), "message"))
        Run(CloseMsgBox())
        Throw New Exception("the program went on without its settings")
    End Sub

    Public Sub TestStartWithoutDatabase()
        File.Delete(DbFile)
        ExpectEnd(Sub() Equal("データベースに接続できませんでした。強制終了いたします。", Messages.Single(), "message"))
        Run(CloseMsgBox())
        Throw New Exception("the program went on without its database")
    End Sub

End Class
