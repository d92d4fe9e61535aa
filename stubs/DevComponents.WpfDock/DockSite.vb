' Stand-in for DevComponents' DockSite: a DockPanel around the split panels. Its Layout string, an XML
' of the stand-in's own, records the order of the DockWindows in each DockWindowGroup and which one is
' selected; it does not record floating or sizes.
Public Class DockSite
    Inherits DockPanel

    ''' <summary>
    ''' Raised after Layout is set and after a DockWindow closes.
    ''' </summary>
    Public Event DockChanged As RoutedEventHandler

    Public Sub New()
        Me.AddHandler(DockWindow.ClosedEvent, New RoutedEventHandler(Sub(sender, e) RaiseEvent DockChanged(Me, New RoutedEventArgs())))
    End Sub

    ''' <summary>
    ''' Setting it puts the named windows of each group first, in the stored order, and selects the
    ''' stored one; windows it does not name stay after them, names with no window are skipped, and a
    ''' string that is not such XML throws.
    ''' </summary>
    Public Property Layout As String
        Get
            Return <Layout><%= From g In Groups(Me) Select
                               <Group><%= From w In g.Items.OfType(Of DockWindow)() Select
                                          <Window Name=<%= w.Name %> Selected=<%= w.IsSelected %>/> %></Group> %></Layout>.ToString()
        End Get
        Set(ByVal value As String)
            Dim stored = XElement.Parse(value).<Group>.ToList()
            Dim siteGroups = Groups(Me).ToList()
            For i = 0 To Math.Min(stored.Count, siteGroups.Count) - 1
                Dim items = siteGroups(i).Items
                Dim windows = items.OfType(Of DockWindow)().ToList()
                Dim position = 0
                For Each saved In stored(i).<Window>
                    Dim win = windows.Find(Function(w) w.Name = saved.@Name)
                    If win Is Nothing Then Continue For
                    If items.IndexOf(win) <> position Then
                        items.Remove(win)
                        items.Insert(position, win)
                    End If
                    position += 1
                    If saved.@Selected = "true" Then siteGroups(i).SelectedItem = win
                Next
            Next
            RaiseEvent DockChanged(Me, New RoutedEventArgs())
        End Set
    End Property

    Private Iterator Function Groups(ByVal node As DependencyObject) As IEnumerable(Of DockWindowGroup)
        For Each child In LogicalTreeHelper.GetChildren(node).OfType(Of DependencyObject)()
            If TypeOf child Is DockWindowGroup Then
                Yield DirectCast(child, DockWindowGroup)
            Else
                For Each group In Groups(child)
                    Yield group
                Next
            End If
        Next
    End Function
End Class
