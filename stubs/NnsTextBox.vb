' Stand-in for NnsTextBox.NnsTextBox, the input text box of the common controls library.
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
