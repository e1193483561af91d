Namespace Global.NnsTextBox

    ''' <summary>
    ''' The common entry box.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
