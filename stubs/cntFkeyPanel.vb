' Stand-in for cntFkeyPanel.cntFkeyPanel, the older function-key panel. The program only uses it
' as the report's progress holder (gcntFP), which is never put on a form.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Public mcntFPintPbar(1) As Integer

        ''' <summary>Draws nothing: this panel is never shown.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        End Sub
    End Class

End Namespace
