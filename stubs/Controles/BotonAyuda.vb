' Stand-in for the BotonAyuda control library: a plain button with the property the form sets.
Namespace BotonAyuda

    Public Class BotonAyuda
        Inherits Button

        Public Property WebAyuda As String
    End Class

End Namespace
