''' <summary>
''' Main window: clicking lblRegister opens the Register dialog modally, blocking until it closes.
''' </summary>
Public Class MainMyBD

    Private Sub lblRegister_Click(sender As System.Object, e As System.EventArgs) Handles lblRegister.Click
        Register.ShowDialog()
    End Sub

End Class
