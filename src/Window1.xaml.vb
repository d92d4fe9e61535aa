' Once the window has loaded, a dispatcher timer ticks about once a second on the UI thread, and
' each tick refreshes the LearnWPFFeed XML data provider so that any bound content reloads.
Imports System.Windows.Threading


Partial Public Class Window1

    Private WithEvents oTimer As DispatcherTimer

    Private Sub Window1_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        oTimer = New DispatcherTimer()
        'Set the Time Interval
        oTimer.Interval = TimeSpan.FromMilliseconds(1000)
        oTimer.Start()
    End Sub
    Private Sub oTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        Dim xDP As System.Windows.Data.XmlDataProvider
        Try
            ' FindResource throws when the key cannot be found, so the catch sets Nothing and that
            ' tick skips the refresh.
            xDP = Test.FindResource("LearnWPFFeed")
        Catch ex As Exception
            xDP = Nothing
        End Try
        If xDP IsNot Nothing Then
            xDP.Refresh()
        End If

    End Sub


    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Window.Loaded

    End Sub
  End Class
