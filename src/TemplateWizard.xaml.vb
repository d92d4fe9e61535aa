''' <summary>
''' Window type whose Loaded event handler performs no work.
''' </summary>
Public Class TemplateWizard

    Private Sub TemplateWizard_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

    End Sub
End Class
