' Stand-in for DevComponents' RibbonWindow: a plain WPF Window, the base of MainCanvas.
Public Class RibbonWindow
    Inherits Window
End Class
