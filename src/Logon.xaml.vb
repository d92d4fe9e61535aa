''' <summary>
''' Code-behind class for its XAML view; it declares no members yet.
''' </summary>
Public Class Logon
End Class
