' Stand-in for cntFkeyPanel86.cntFkeyPanel86, the function-key panel control: buttons for keys
' 1-24 (13-24 = Shift+F1-F12), a message line and a progress bar.
Namespace cntFkeyPanel86

    Public Class cntFkeyPanel86
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer
        Public Event cntFkey_Down(ByVal e As Integer)

        Private mBtn(24) As Button
        Private mMsg As New Label With {.Name = "lblMsg", .BorderStyle = BorderStyle.Fixed3D, .TextAlign = ContentAlignment.MiddleLeft}
        Private mBar As New ProgressBar With {.Name = "pbrFP"}

        Public Sub New()
            For i As Integer = 1 To 24
                Dim n As Integer = i
                mBtn(i) = New Button With {.Name = "btnF" & i, .TabStop = False}
                AddHandler mBtn(i).Click, Sub() cntFkey_Down_Chk(n)
                Controls.Add(mBtn(i))
            Next
            Controls.Add(mMsg)
            Controls.Add(mBar)
            Size = New Size(796, 99)
            mcntFP_Init()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            Dim w As Integer = Width \ 12
            For i As Integer = 1 To 24
                mBtn(i).SetBounds(((i - 1) Mod 12) * w, If(i > 12, 32, 0), w - 2, 31)
            Next
            mMsg.SetBounds(0, 65, Width, 18)
            mBar.SetBounds(0, 85, Width, 13)
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1 redraws the keys, 5 the message line, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 24
                        Dim b As Button = mBtn(i)
                        b.Enabled = mcntFPintF_FUNC(i)
                        b.Text = If(mcntFPstrB_NAME(i) = "", "", mcntFPstrL_NAME(i).Trim & " " & mcntFPstrB_NAME(i))
                        b.BackColor = If(b.Enabled, mcntFPcolBColor(i), SystemColors.Control)
                        b.ForeColor = mcntFPcolFColor(i)
                    Next
                Case 5
                    mMsg.Text = mcntFPstrMsg
                    mMsg.Update()
                Case 6
                    mBar.Maximum = Math.Max(0, mcntFPintPbar(0))
                    mBar.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mBar.Maximum)
                    mBar.Update()
            End Select
        End Sub

        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

    End Class

End Namespace
