''' <summary>
''' Code-behind class for its XAML view, adding no members or handlers.
''' </summary>
Public Class GridQueues
End Class
