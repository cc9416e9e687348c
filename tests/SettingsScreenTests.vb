' Shift+F5 (設定): the settings screen behind the super password, through the program's own code.
Option Strict On
Imports PrintRange = Frmプリント範囲.mFrmプリント範囲
Imports PassWord = cls共通.mFrmPassWord

Public Class SettingsScreenTests

    ''' <summary>Ready once the print-range screen has laid itself out.</summary>
    Friend Shared Function Shown() As TestStep
        Return S("print-range screen", Function() Open(Of PrintRange)() IsNot Nothing AndAlso Open(Of PrintRange)().txtレポートFrom.Visible, Sub() Return)
    End Function

    ''' <summary>A key that opens a modal window: posted, so that the step timer runs on inside it.</summary>
    Friend Shared Function Key(ByVal k As Keys) As TestStep
        Return S("key " & k.ToString, Function() True, Sub() Open(Of PrintRange)().BeginInvoke(Sub() Press(Open(Of PrintRange)(), k)))
    End Function

    ''' <summary>Types a number into the number dialog and presses OK.</summary>
    Friend Shared Function Type(ByVal text As String) As TestStep
        Return S("number dialog", Function() Open(Of PassWord)() IsNot Nothing,
                 Sub()
                     Dim d As PassWord = Open(Of PassWord)()
                     d.txtPassWord.Text = text
                     d.btnOK.PerformClick()
                 End Sub)
    End Function

    ' The right password keeps the settings screen open until its own F1 closes it.
    Public Sub TestRightPasswordOpensSettings()
        Run(Shown(), Key(Keys.F5 Or Keys.Shift), Type(Setting("XmlSuperPassWord")),
            S("settings screen, no message: F1", Function() Open(Of PassWord)() Is Nothing AndAlso MsgBoxForm() Is Nothing AndAlso Open(Of FrmSK5103_設定)() IsNot Nothing,
              Sub() Press(Open(Of FrmSK5103_設定)(), Keys.F1)),
            S("back: F1", Function() Open(Of FrmSK5103_設定)() Is Nothing, Sub() Press(Open(Of PrintRange)(), Keys.F1)))
    End Sub

    ' A wrong password is refused and the settings screen closes again.
    Public Sub TestWrongPasswordIsRefused()
        Run(Shown(), Key(Keys.F5 Or Keys.Shift), Type(CStr(CInt(Setting("XmlSuperPassWord")) + 1)), CloseMsgBox(),
            S("back: F1", Function() Open(Of FrmSK5103_設定)() Is Nothing, Sub() Press(Open(Of PrintRange)(), Keys.F1)))
        Equal("パスワードが違います。処理を終了します。", Messages.Single(), "message")
    End Sub

End Class
