' The host program's part: it opens the add-in's login dialog.
Module Program
    Sub Main()
        Using dialog As New ValtaLix.frmLogin
            dialog.ShowDialog()
        End Using
    End Sub
End Module
