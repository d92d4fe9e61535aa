' Hosts a docking window whose panels come from rows of an Access database and whose arrangement
' is kept in an XML file under the local application-data folder. On load, LoadControls turns each
' Configuration row into a docked window, Load reads the saved layout string into m_sLayout, and
' that string is then applied to AppDock. The Add button creates a window and stores its row so
' that it comes back on the next run. On closing, the live layout is copied into m_sLayout and
' Save writes it out, so m_sLayout is the only hand-off between the dock and the file.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.WpfDock
Imports System.IO
Imports System.Threading
Imports System.Windows.Media.Animation
Imports System.Windows.Controls.Primitives
Imports System.Diagnostics
Imports DevComponents.WpfEditors
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Threading

Public Class MainCanvas

    ''' <summary>
    ''' Ticks once a second after Loaded starts it; WithEvents routes each Tick to oTimer_Tick.
    ''' </summary>
    Dim WithEvents oTimer As DispatcherTimer
    ''' <summary>
    ''' Layout string passed between the dock and the settings file; an empty string means no saved
    ''' layout was found.
    ''' </summary>
    Private m_sLayout As String

    Private Sub TabCanvasTabClosing(ByVal sender As System.Object, ByVal e As DevComponents.WpfEditors.TabClosingRoutedEventArgs)
        ' Answering No cancels the close, so the tab stays open.
        If MessageBox.Show("Close tab?? ", "Closing event", MessageBoxButton.YesNo) = MessageBoxResult.No Then
            e.Cancel = True
        End If

    End Sub

#Region "Window Events"
    ''' <summary>
    ''' docking & docked windows activated
    ''' </summary>
    Private Sub DockWindowActivated(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'window activated
    End Sub

    ''' <summary>
    ''' docking & docked windows deactivated
    ''' </summary>
    Private Sub DockWindowDeactivated(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' window deactivated
    End Sub

    ''' <summary>
    ''' docking & docked windows closed
    ''' </summary>
    Private Sub DockWindowClosed(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'window closed
    End Sub

    ''' <summary>
    ''' docking & docked windows closing
    ''' </summary>
    Private Sub DockWindowClosing(ByVal sender As System.Object, ByVal e As DevComponents.WpfDock.CancelSourceRoutedEventArgs)
        ' window closing
    End Sub

#End Region

    ''' <summary>
    ''' Closing
    ''' </summary>
    Private Sub MainCanvas_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Save writes this field rather than reading the dock, so the field must be refreshed
        ' first.
        m_sLayout = AppDock.Layout
        Save()
    End Sub

    Private Sub MainCanvas_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        m_sLayout = ""
        ' Windows are created from the database before the layout is read and applied, so the
        ' named windows exist when the layout is set. If Load finds no file, m_sLayout stays empty
        ' and the dock keeps its default arrangement.
        LoadControls()
        Load()
        If m_sLayout <> "" Then
            Try

                ' A layout string the dock rejects is ignored, and startup continues with the
                ' default arrangement.
                AppDock.Layout = m_sLayout
            Catch ex As Exception

            End Try
        End If
        oTimer = New DispatcherTimer
        oTimer.Interval = TimeSpan.FromMilliseconds(1000)
        oTimer.Start()
    End Sub

    ''' <summary>
    ''' Enclose XML timer for refresh
    ''' </summary>
    Private Sub oTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        Dim xmlData As XmlDataProvider

        Try

            ' FindResource throws when the key is missing, so the catch turns that case into
            ' Nothing and the refresh is skipped.
            xmlData = MyPanelBottom.FindResource("LearnWPFFeed")

        Catch ex As Exception
            xmlData = Nothing

        End Try
        If Not (xmlData Is Nothing) Then
            xmlData.Refresh()
        End If

        ' Writes the current layout string to the debug output on every tick.
        Debug.Print(AppDock.Layout)
    End Sub

#Region "Save/load"
    Public Sub Save()
        Dim sPath As String = GetAppDataPath()
        ' GetAppDataPath ends with a backslash, so the file name is appended directly.
        sPath &= "rts_test.xml"
        Dim writer As XmlTextWriter

        Try
            ' Creating the writer replaces any existing file; if creation fails, the user sees the
            ' message and nothing is saved.
            writer = New XmlTextWriter(sPath, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MsgBox(ex.Message)
            writer = Nothing
        End Try

        If Not (writer Is Nothing) Then
            writer.Formatting = Formatting.Indented

            writer.WriteStartDocument()
            writer.WriteStartElement("DesktopInstallSettings")
            writer.WriteStartElement("Layout")

            ' WriteString escapes characters such as < and &, so a layout that is itself XML is
            ' stored as text and comes back unchanged through ReadString in Load.
            writer.WriteString(m_sLayout)

            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.Flush()
            writer.Close()
        End If
    End Sub

    ''' <summary>
    ''' Add control to DB
    ''' </summary>
    Public Sub AddControl(ByVal Title As String, ByVal ControlName As String)
        ' Adds one panel row. If the database can't be opened or the insert fails, a message shows.
        Dim SqlStr As String = "INSERT INTO Configuration " &
         " (ControlName, Title) VALUES ( ?, ? )"
        ' |DataDirectory| is replaced with the application's data directory when the connection
        ' opens.
        Dim strAccessConn As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & """" & "|DataDirectory|\Database.accdb" & """"
        Dim AccessConn As New OleDbConnection(strAccessConn)
        Dim oCommand As New OleDbCommand(SqlStr)
        ' OLE DB binds the ? markers by position, not by name, so these two calls must stay in the
        ' column order of the INSERT.
        oCommand.Parameters.AddWithValue("ControlName", ControlName)
        oCommand.Parameters.AddWithValue("Title", Title)
        oCommand.Connection = AccessConn

        Try
            AccessConn.Open()
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        AccessConn.Close()

    End Sub

    ''' <summary>
    ''' Load control from DB
    ''' </summary>
    Public Sub LoadControls()
        Dim oReader As OleDbDataReader = Nothing
        Dim SqlStr As String = "SELECT ControlName, Title FROM Configuration"
        Dim strAccessConn As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & """" & "|DataDirectory|\Database.accdb" & """"
        Dim AccessConn As New OleDbConnection(strAccessConn)
        Dim oCommand As New OleDbCommand(SqlStr)
        oCommand.Connection = AccessConn
        AccessConn.Open()
        Try
            ' If the query fails, oReader stays Nothing and no windows are created.
            oReader = oCommand.ExecuteReader()
        Catch ex As Exception

        End Try
        If Not (oReader Is Nothing) Then

            While oReader.Read

                Dim sTitle As String = oReader("Title")
                Dim sControlName As String = oReader("ControlName")
                ' Each row's ControlName is reused as the window name, which keeps the name stable
                ' across runs.
                CreateWindow(sTitle, sControlName)

            End While
            oReader.Close()

        End If
        AccessConn.Close()

    End Sub

    ''' <summary>
    ''' Load control configuration
    ''' </summary>
    Public Sub Load()
        Dim sPath As String = GetAppDataPath()
        sPath &= "rts_test.xml"

        ' With no settings file, m_sLayout keeps its current value.
        If File.Exists(sPath) Then
            Dim reader As XmlTextReader = New XmlTextReader(sPath)
            ' With no resolver, external resources referenced from the file are not fetched.
            reader.XmlResolver = Nothing
            Dim sNodeName As String
            While reader.Read()
                sNodeName = reader.Name
                If sNodeName = "Layout" Then
                    ' ReadString returns the element's text; if several Layout elements appear,
                    ' the last one read wins.
                    m_sLayout = reader.ReadString
                End If
            End While
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Grab application data path
    ''' </summary>
    Function GetAppDataPath() As String
        ' Returns the local application-data folder plus a fixed subfolder, always ending in a
        ' backslash, and creates the subfolder the first time it is needed.
        Dim sRet As String = ""
        sRet = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        sRet &= "\Renrara\"

        If Not (Directory.Exists(sRet)) Then
            Directory.CreateDirectory(sRet)
        End If

        Return sRet
    End Function
#End Region

    ''' <summary>
    ''' Adds a window holding a new GridQueues control to dockGroup, selects it, and returns its
    ''' name so the caller can store it.
    ''' </summary>
    Private Function CreateWindow(ByVal Title As String, Optional ByVal controlName As String = "") As String
        Dim win As New DockWindow
        Dim sCtlName As String = String.Empty

        ' An empty name means a new panel. For example, a tick count of 1234567 gives CTL1234567;
        ' the letter prefix keeps it a valid WPF element name, which cannot start with a digit.
        If controlName = "" Then
            'Create an unique window name for layout purposes
            sCtlName = String.Format("CTL{0}", Now.Ticks)
        Else
            sCtlName = controlName
        End If

        'set window name
        win.Name = sCtlName

        '' Assign window title
        win.Header = Title
        win.Content = New GridQueues
        dockGroup.Items.Add(win)
        ' Selecting it makes the new window the visible one in its group.
        win.IsSelected = True

        Return sCtlName
    End Function

#Region "Events"
    ''' <summary>
    ''' Add UI element
    ''' </summary>
    Private Sub But_Add_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles But_Add.Click
        ' The generated name is stored with the title so that LoadControls recreates the window
        ' under the same name on the next start.
        Dim sControlName As String = CreateWindow("Test")
        AddControl("Test", sControlName)
    End Sub
#End Region

    Private Sub AppDock_DockChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles AppDock.DockChanged

    End Sub
End Class
