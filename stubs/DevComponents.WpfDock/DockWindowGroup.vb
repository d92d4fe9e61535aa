' Stand-in for DevComponents' DockWindowGroup: a WPF TabControl whose tabs are DockWindows.
Public Class DockWindowGroup
    Inherits TabControl
End Class
