' Sets up a settings screen: once shown, it initializes the header and function-key panels,
' enables F1, F3 and F12 with their labels and colors, copies the panel's enabled flags into Fkey,
' then asks for a password and closes if it does not match gintIniSuperPassWord. F1 to F12 presses
' on the form go to the panel's cntFkey_Down_Chk, which raises cntFkey_Down back here, where F1
' closes the form.
Option Strict On
Option Explicit On

Public Class FrmSK5103_設定
    ''' <summary>
    ''' Enabled flag per function key, filled for indexes 1 to 24 after setup; index 0 is not set by
    ''' that loop.
    ''' </summary>
    Private Fkey(24) As Boolean

    ''' <summary>
    ''' Function-key numbers, 1-based, used as indexes into the panel's arrays.
    ''' </summary>
    Const F終了 As Integer = 1
    Const F中止 As Integer = 3
    Const F実行 As Integer = 12

    Private Sub FrmSK5103_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '帳票ヘッダー･Ｆキーパネルの初期設定
        Me.CntHP.mcntHP_Init()
        Me.CntFP.mcntFP_Init()

        '帳票見出し
        Me.CntHP.mcntHP_NAME(0) = "品番別ﾍﾞｽﾄﾗﾝｸ企画 設定"
        Me.CntHP.mcntHP_Disp()

        'Fキー表示(不要Fキーを塗色クリア)
        Me.CntFP.mcntFPintF_FUNC(0) = True

        Me.CntFP.mcntFPintF_FUNC(F終了) = True
        Me.CntFP.mcntFPstrL_NAME(F終了) = "F1"
        Me.CntFP.mcntFPstrB_NAME(F終了) = "終了"
        Me.CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = Color.Black

        Me.CntFP.mcntFPintF_FUNC(F中止) = True
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F3"
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = Color.Red

        Me.CntFP.mcntFPintF_FUNC(F実行) = True
        Me.CntFP.mcntFPstrL_NAME(F実行) = "F12"
        Me.CntFP.mcntFPstrB_NAME(F実行) = "実行"
        Me.CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        Me.CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        For ii As Integer = 1 To 24
            Fkey(ii) = Me.CntFP.mcntFPintF_FUNC(ii)
        Next
        Me.CntFP.cntsubFP_Disp(F終了)

        Call sub処理開始()

    End Sub

    Private Sub FrmSK5103_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Converts the key to its 1-based number, e.g. F3 gives 114 - 112 + 1 = 3, which
            ' equals F中止.
            Me.CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了
                Me.Close()
            Case F中止
            Case F実行
        End Select
    End Sub
    Private Sub sub処理開始()

        'パスワード入力
        gobjPassWord.ShowDialog()
        ' Runs only after the panel is drawn, so a mismatch closes a screen the user has already
        ' seen.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
            Exit Sub
        End If
    End Sub

End Class
