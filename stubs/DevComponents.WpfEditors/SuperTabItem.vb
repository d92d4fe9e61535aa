' Stand-in for DevComponents' SuperTabItem: a WPF TabItem that a middle click on its header closes,
' unless a handler of its bubbling Closing event sets Cancel.
Public Class SuperTabItem
    Inherits TabItem

    Public Shared ReadOnly ClosingEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Closing", RoutingStrategy.Bubble, GetType(TabClosingRoutedEventHandler), GetType(SuperTabItem))

    Public Shared Sub AddClosingHandler(ByVal element As UIElement, ByVal handler As TabClosingRoutedEventHandler)
        element.AddHandler(ClosingEvent, handler)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseButtonEventArgs)
        MyBase.OnMouseUp(e)
        If e.ChangedButton <> MouseButton.Middle Then Return
        e.Handled = True
        Dim args As New TabClosingRoutedEventArgs(ClosingEvent, Me)
        Me.RaiseEvent(args)
        If Not args.Cancel Then ItemsControl.ItemsControlFromItemContainer(Me).Items.Remove(Me)
    End Sub
End Class

Public Delegate Sub TabClosingRoutedEventHandler(ByVal sender As Object, ByVal e As TabClosingRoutedEventArgs)

Public Class TabClosingRoutedEventArgs
    Inherits RoutedEventArgs

    Public Property Cancel As Boolean

    Public Sub New(ByVal routedEvent As RoutedEvent, ByVal source As Object)
        MyBase.New(routedEvent, source)
    End Sub
End Class
