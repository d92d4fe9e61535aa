' Stand-in for DevComponents' Ribbon: an empty strip at the top of the window, with no tabs or commands.
Public Class Ribbon
    Inherits Border

    Public Sub New()
        Height = 24
    End Sub
End Class
