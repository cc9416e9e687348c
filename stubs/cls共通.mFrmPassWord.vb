' Stand-in for cls共通.mFrmPassWord, the dialog where the operator types a (pass)word number.
' mintPassWord holds the number after ShowDialog: 0 when empty, not a number or cancelled.
Namespace cls共通

    Public Class mFrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Public txtPassWord As New TextBox With {.Name = "txtPassWord", .Location = New Point(12, 34), .Width = 176}
        Public btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(12, 66)}
        Public btnCancel As New Button With {.Name = "btnCancel", .Text = "ｷｬﾝｾﾙ", .DialogResult = DialogResult.Cancel, .Location = New Point(113, 66)}

        Public Sub New(Optional ByVal strTitle As String = "パスワード", Optional ByVal blnMask As Boolean = True)
            Text = strTitle
            ClientSize = New Size(200, 100)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            If blnMask Then txtPassWord.PasswordChar = "*"c
            Controls.Add(New Label With {.Text = strTitle & "を入力してください。", .Location = New Point(12, 10), .AutoSize = True})
            Controls.AddRange({txtPassWord, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        ' The dialog is shown again and again; typed input goes to the box each time.
        Protected Overrides Sub OnActivated(ByVal e As EventArgs)
            MyBase.OnActivated(e)
            txtPassWord.Select()
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If DialogResult <> DialogResult.OK OrElse Not Integer.TryParse(txtPassWord.Text, mintPassWord) Then mintPassWord = 0
            txtPassWord.Text = ""
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
