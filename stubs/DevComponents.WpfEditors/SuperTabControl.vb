' Stand-in for DevComponents' SuperTabControl: a plain WPF TabControl holding SuperTabItems.
Public Class SuperTabControl
    Inherits TabControl
End Class
