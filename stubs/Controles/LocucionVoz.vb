' Stand-in for the LocucionVoz speech control: speech is a device, so this is an empty control
' with the properties the form sets.
Namespace LocucionVoz

    Public Class LocucionVoz
        Inherits UserControl

        Public Property AudiosBotonAyuda As String
        Public Property AudiosNomPrograma As String
        Public Property AudiosTipoProgramaAyuda As String
        Public Property CambiarTextoBoton As String
        Public Property IdAudio As String
    End Class

End Namespace
