' Start of the program: runs the backup form.
Module Programa
    Sub Main()
        Application.Run(New frm_copiaSeguridad())
    End Sub
End Module
