' Stand-in for cntHaedPanel86.cntHeadPanel86 (namespace spelled "Haed"), the screen header panel:
' 0 title, 1 system, 2 version, 3-8 store/terminal/staff captions and values, 11 printer.
Namespace cntHaedPanel86

    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private mLbl(11) As Label
        Private Shared ReadOnly mPos As Point() = {New Point(8, 6), New Point(10, 52), New Point(120, 52),
            New Point(450, 6), New Point(530, 6), New Point(450, 29), New Point(530, 29), New Point(450, 52),
            New Point(530, 52), New Point(620, 6), New Point(620, 29), New Point(620, 52)}

        Public Sub New()
            Size = New Size(800, 80)
            BorderStyle = BorderStyle.FixedSingle
            For i As Integer = 0 To 11
                mLbl(i) = New Label With {.Name = "lblHP" & i, .Location = mPos(i), .AutoSize = True}
                Controls.Add(mLbl(i))
            Next
            mLbl(0).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 11
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 11
                mLbl(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace
