' Stand-in for DevComponents' DockWindow: a tab of a DockWindowGroup. It raises Activated and
' Deactivated as it is selected and unselected, and a middle click on its header closes it unless a
' Closing handler sets Cancel. It does not float or move to another group.
Public Class DockWindow
    Inherits TabItem

    Public Shared ReadOnly ActivatedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Activated", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DockWindow))
    Public Shared ReadOnly DeactivatedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Deactivated", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DockWindow))
    Public Shared ReadOnly ClosingEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Closing", RoutingStrategy.Bubble, GetType(CancelSourceRoutedEventHandler), GetType(DockWindow))
    Public Shared ReadOnly ClosedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Closed", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DockWindow))

    Public Shared Sub AddActivatedHandler(ByVal element As UIElement, ByVal handler As RoutedEventHandler)
        element.AddHandler(ActivatedEvent, handler)
    End Sub

    Public Shared Sub AddDeactivatedHandler(ByVal element As UIElement, ByVal handler As RoutedEventHandler)
        element.AddHandler(DeactivatedEvent, handler)
    End Sub

    Public Shared Sub AddClosingHandler(ByVal element As UIElement, ByVal handler As CancelSourceRoutedEventHandler)
        element.AddHandler(ClosingEvent, handler)
    End Sub

    Public Shared Sub AddClosedHandler(ByVal element As UIElement, ByVal handler As RoutedEventHandler)
        element.AddHandler(ClosedEvent, handler)
    End Sub

    Protected Overrides Sub OnSelected(ByVal e As RoutedEventArgs)
        MyBase.OnSelected(e)
        Me.RaiseEvent(New RoutedEventArgs(ActivatedEvent, Me))
    End Sub

    Protected Overrides Sub OnUnselected(ByVal e As RoutedEventArgs)
        MyBase.OnUnselected(e)
        Me.RaiseEvent(New RoutedEventArgs(DeactivatedEvent, Me))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseButtonEventArgs)
        MyBase.OnMouseUp(e)
        If e.ChangedButton <> MouseButton.Middle Then Return
        e.Handled = True
        Dim args As New CancelSourceRoutedEventArgs(ClosingEvent, Me)
        Me.RaiseEvent(args)
        If args.Cancel Then Return
        Dim group As ItemsControl = ItemsControl.ItemsControlFromItemContainer(Me)
        group.Items.Remove(Me)
        ' Raised on the group, as the window has left the tree, so that Closed still bubbles up to the DockSite.
        group.RaiseEvent(New RoutedEventArgs(ClosedEvent, Me))
    End Sub
End Class

Public Delegate Sub CancelSourceRoutedEventHandler(ByVal sender As Object, ByVal e As CancelSourceRoutedEventArgs)

Public Class CancelSourceRoutedEventArgs
    Inherits RoutedEventArgs

    Public Property Cancel As Boolean

    Public Sub New(ByVal routedEvent As RoutedEvent, ByVal source As Object)
        MyBase.New(routedEvent, source)
    End Sub
End Class
