' Stand-in for DevComponents' SplitPanel: a DockPanel whose last child fills it, with no splitters.
Public Class SplitPanel
    Inherits DockPanel
End Class
