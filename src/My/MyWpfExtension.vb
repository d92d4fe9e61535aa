' Adds WPF-specific members to the My namespace: Application, Computer, User, Log and Windows.
' Computer, User, Log and Windows each come from a ThreadSafeObjectProvider, which creates its
' object on first use and keeps one per thread. MyWindows exposes a default instance of each
' listed window type. Its getter creates the window on first access through Create__Instance__,
' and setting the property to Nothing drops the stored reference so the next get builds a new one.
' A thread-static table of types under construction stops a window's constructor from reaching its
' own default instance. The module is compiled only when _MyType is not Empty.
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for Wpf specific objects
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider builds its object lazily, so nothing is created until the matching
        ''' property is read.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Casts the running WPF application to the project's Application class; when there
                ' is no current application, this returns Nothing.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns information for the current Web user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns the application log object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns objects created by the WindowsFormsApplicationBase.AppSplashScreen
        '''   property
        ''' </summary>
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' The provider keeps one MyWindows per thread, so each thread gets its own set of
                ' default window instances.
                Return s_Windows.GetInstance()
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows
            ''' <summary>
            ''' Backing field for the default Logon window; it is Nothing until the first read and
            ''' again after a reset.
            ''' </summary>
            Public m_Logon As Logon
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Public Property Logon() As Logon
                Get
                    ' Creates the window only when the field is Nothing, so repeated reads return
                    ' the same window.
                    Me.m_Logon = Create__Instance__(Of Logon)(Me.m_Logon)
                    Return Me.m_Logon
                End Get
                Set(ByVal value As Logon)
                    ' Assigning the current instance, including Nothing when the field is already
                    ' Nothing, changes nothing.
                    If (value Is Me.m_Logon) Then
                        Return
                    End If
                    If Not (value Is Nothing) Then
                        ' Only Nothing may be assigned, because the getter alone creates default
                        ' instances.
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    ' Clears the field only; the window object itself is not closed here.
                    Me.Dispose__Instance__(Of Logon)(Me.m_Logon)
                End Set
            End Property
            Public m_MainCanvas As MainCanvas
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Public Property MainCanvas() As MainCanvas
                Get
                    ' Same pattern as Logon: the window is created lazily on read and reset only
                    ' by assigning Nothing.
                    Me.m_MainCanvas = Create__Instance__(Of MainCanvas)(Me.m_MainCanvas)
                    Return Me.m_MainCanvas
                End Get
                Set(ByVal value As MainCanvas)
                    If (value Is Me.m_MainCanvas) Then
                        Return
                    End If
                    If Not (value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of MainCanvas)(Me.m_MainCanvas)
                End Set
            End Property
            ''' <summary>
            ''' Follows the same lazy-create and reset-to-Nothing rules as the other window
            ''' properties.
            ''' </summary>
            Public m_TemplateWizard As TemplateWizard
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Public Property TemplateWizard() As TemplateWizard
                Get
                    Me.m_TemplateWizard = Create__Instance__(Of TemplateWizard)(Me.m_TemplateWizard)
                    Return Me.m_TemplateWizard
                End Get
                Set(ByVal value As TemplateWizard)
                    If (value Is Me.m_TemplateWizard) Then
                        Return
                    End If
                    If Not (value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of TemplateWizard)(Me.m_TemplateWizard)
                End Set
            End Property
            ''' <summary>
            ''' Follows the same lazy-create and reset-to-Nothing rules as the other window
            ''' properties.
            ''' </summary>
            Public m_Window1 As Window1
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Public Property Window1() As Window1
                Get
                    Me.m_Window1 = Create__Instance__(Of Window1)(Me.m_Window1)
                    Return Me.m_Window1
                End Get
                Set(ByVal value As Window1)
                    If (value Is Me.m_Window1) Then
                        Return
                    End If
                    If Not (value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of Window1)(Me.m_Window1)
                End Set
            End Property
            ''' <summary>
            ''' Returns instance unchanged when it already exists; otherwise it constructs a new T.
            ''' Before constructing, T is added to s_WindowBeingCreated. If T is already present,
            ''' the call came from inside T's own constructor and would recurse without end, so it
            ''' throws instead. For example, if MainCanvas's constructor reads
            ''' My.Windows.MainCanvas, the field is still Nothing and the key MainCanvas is present,
            ''' so InvalidOperationException results.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
             Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If (instance Is Nothing) Then
                    If (Global.WpfApplication1.My.MyWpfExtension.MyWindows.s_WindowBeingCreated IsNot Nothing) Then
                        If (Global.WpfApplication1.My.MyWpfExtension.MyWindows.s_WindowBeingCreated.ContainsKey(GetType(T))) Then
                            Throw New InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The table is created lazily, once per thread, because its field is
                        ' thread-static.
                        Global.WpfApplication1.My.MyWpfExtension.MyWindows.s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    Global.WpfApplication1.My.MyWpfExtension.MyWindows.s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        ' Finally removes the key even when the constructor throws, so a later
                        ' attempt on this thread is not blocked by a stale entry.
                        Global.WpfApplication1.My.MyWpfExtension.MyWindows.s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            <Global.System.Diagnostics.DebuggerHidden()> _
             Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' ByRef lets this clear the caller's backing field directly.
                instance = Nothing
            End Sub

            <Global.System.Diagnostics.DebuggerHidden()> _
             <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
             Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Being thread-static, the table lets each thread track only the windows it is
            ''' constructing itself.
            ''' </summary>
            <Global.System.ThreadStaticAttribute()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            ''' <summary>
            ''' This override and the ones below only forward to Object or return a fixed type, and
            ''' EditorBrowsable Never hides them from IntelliSense listings.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
             Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function


            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
             Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function


            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
             Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function


            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
             Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function

        End Class

    End Module

End Namespace

#End If
