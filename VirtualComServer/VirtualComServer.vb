Imports Microsoft.Win32
Imports System.Threading
Imports System.ServiceProcess

Partial Public Class VirtualComServer

    Public Const MyApplication As String = "VirtualComServer"
    Public VirtualComServerEventLog As New System.Diagnostics.EventLog
    Private MyServiceController As ServiceController

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Top = -50000
        VirtualComServerEventLog.Log = "System"
        VirtualComServerEventLog.Source = "VirtualCom"
        MyServiceController = New ServiceController("VirtualComService")
        SetStart()
        Me.Visible = False

    End Sub

    ''' <summary>
    ''' Closing waits until every COM thread has finished: each running thread is switched to
    ''' StateOnExit, and the loop repeats while any state is still StateOnStart or StateOnExit. A
    ''' thread leaves that state only when its own cleanup sets StateOnStop. DoEvents keeps the
    ''' message pump alive during the wait.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        Dim Stop1 As Boolean = True

        While Stop1
            Stop1 = False
            For i = COM_START To COM_MAX
                If ThreadComState(i) = StateOnStart Then                        ' COM ist gestartet, stop einleiten
                    ThreadComState(i) = StateOnExit
                    Stop1 = True
                ElseIf ThreadComState(i) = StateOnExit Then                   ' COM State on Stop
                    Stop1 = True
                End If
            Next
            Application.DoEvents()
        End While

    End Sub

    ''' <summary>
    ''' Each tick polls the service and closes the form once the service is Stopped. Errors from
    ''' Refresh or Status, such as when the service is not installed, are ignored, and the tick goes
    ''' on to Timer().
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            MyServiceController.Refresh()
            Dim MyStatus As ServiceProcess.ServiceControllerStatus = MyServiceController.Status
            If MyStatus = ServiceProcess.ServiceControllerStatus.Stopped Then
                Me.Close()
                Timer1.Enabled = False
                Exit Sub
            End If

        Catch ex As Exception

        End Try
        Timer()
    End Sub

    ''' <summary>
    ''' Brings the threads in line with the configuration on each call. A port that is ReadyToGo and
    ''' not yet started gets a new thread, and a running port that is no longer ready is told to
    ''' exit.
    ''' </summary>
    Private Sub Timer()
        Dim Index As Integer

        If ServiceState = StateOnStart Then
            For Index = COM_START To COM_MAX
                If (ThreadComState(Index) <> StateOnStart) And (COM(Index).ReadyToGo) Then
                    ' The state is set before Start, so the thread's loop condition already holds
                    ' on its first check.
                    ThreadComState(Index) = StateOnStart
                    Dim VirtualCom As New VirtualCom
                    Dim Thread1 As New Thread(AddressOf VirtualCom.ThreadMain)
                    ' ThreadIndex is assigned before Start because ThreadMain reads it at once to
                    ' pick its COM entry.
                    VirtualCom.ThreadIndex = Index
                    Thread1.Name = "Thread VirtualCom " & Index
                    Thread1.Start()
                    Application.DoEvents()
                ElseIf (ThreadComState(Index) = StateOnStart) And (Not COM(Index).ReadyToGo) Then
                    ' The thread notices this at its next tick, closes its sockets and port, and
                    ' sets StateOnStop itself.
                    ThreadComState(Index) = StateOnExit
                End If
            Next
        ElseIf ServiceState = StateOnStop Then
            ' While the service state is stopped, no threads are started and all running ones are
            ' asked to exit.
            For Index = COM_START To COM_MAX
                If ThreadComState(Index) = StateOnStart Then
                    ThreadComState(Index) = StateOnExit
                End If
            Next
        End If
    End Sub

    Private Sub SetStop()
        MyEventLogWriteEntry("OnStop", EventLogEntryType.Information)

        ServiceState = StateOnStop                                    ' Pause Threads
    End Sub

    ''' <summary>
    ''' The timer is disabled while the configuration is reloaded, so no tick runs in between.
    ''' Timer() is called once directly, so ports start without waiting a second. If the
    ''' configuration cannot be read, End terminates the whole process.
    ''' </summary>
    Private Sub SetStart()

        ResetVirtualCom = True
        If GetConfig() Then
            Timer1.Enabled = False
            ServiceState = StateOnStart                                    ' Threads starten
            MyEventLogWriteEntry("OnStart", EventLogEntryType.Information)
            Timer()
            Timer1.Interval = 1000
            Timer1.Enabled = True
        Else
            Me.Close()
            End
        End If

    End Sub

    Private Sub MyEventLogWriteEntry(ByVal Message As String, ByVal Type As System.Diagnostics.EventLogEntryType)
        Try
            ' The entry is written with event ID 1. Logging errors, such as a missing source or a
            ' lack of permission, are ignored so that logging never stops the caller.
            VirtualComServerEventLog.WriteEntry(Message, Type, 1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True once every COM entry has been read and the remoting port resolved, even if
    ''' remoting then fails to start. An error on any COM entry logs its index and jumps to
    ''' ErrorHandler, so the result stays False.
    ''' </summary>
    Private Function GetConfig() As Boolean
        Dim RegistryKey As RegistryKey
        Dim RegistryRemotePort As Integer
        Dim i As Integer

        Try
            GetConfig = False
            Try
                For i = COM_START To COM_MAX                                                                    ' lesen der COMs aus der Registry
                    ReadCom(i)
                Next
            Catch
                MyEventLogWriteEntry("Error read Registry " & i, EventLogEntryType.Error)
                GoTo ErrorHandler
            End Try

            ' read RemotingPort
            RegistryRemotePort = 28282
            RegistryKey = Nothing
            Try
                ' CreateSubKey opens the Settings key, or creates it if it is missing.
                RegistryKey = Registry.LocalMachine.CreateSubKey(MyRegKey & "\Settings")
                If RegistryKey IsNot Nothing Then
                    ' Val turns a missing or non-numeric value into 0. For example, "" gives 0,
                    ' which writes the default "28282" back, while "28300x" gives 28300.
                    RegistryRemotePort = Val(RegistryKey.GetValue("RemotingPort", ""))
                    If RegistryRemotePort = 0 Then
                        RegistryKey.SetValue("RemotingPort", "28282")
                        RegistryRemotePort = 28282
                    End If
                    RegistryKey.Close()
                End If
            Catch ex As Exception

            End Try

            ' A failed remoting start only logs a warning and does not fail the configuration.
            If InitializeRemoteServer(RegistryRemotePort) Then
                MyEventLogWriteEntry("Remoting running...", EventLogEntryType.Information)
            Else
                MyEventLogWriteEntry("Remoting is not running", EventLogEntryType.Warning)
            End If

            GetConfig = True

        Catch ex As Exception

            MyEventLogWriteEntry(Err.Description, EventLogEntryType.Error)
            Exit Function

        End Try
ErrorHandler:

    End Function

    ''' <summary>
    ''' Runs the driver installer only when the stored Version differs from
    ''' Application.ProductVersion. With no stored value the default "0" applies, so the first run
    ''' installs.
    ''' </summary>
    Public Sub InstallDriver()
        Try
            Dim RegistryVersion As String
            Dim RegistryKey As RegistryKey = Nothing
            Dim Time1 As Stopwatch

            RegistryKey = Registry.LocalMachine.CreateSubKey(MyRegKey & "\Settings")
            If RegistryKey IsNot Nothing Then
                RegistryVersion = RegistryKey.GetValue("Version", "0")
                If RegistryVersion <> Application.ProductVersion Then
                    Try
                        ' With Wait set to False, Shell returns as soon as the installer has been
                        ' launched.
                        Shell(Application.StartupPath & "\" & "vspdxp_install.exe", AppWinStyle.Hide, False, -1)
                        MyEventLogWriteEntry(Application.StartupPath & "\" & "vspdxp_install.exe", EventLogEntryType.Information)
                        ' The new version is stored right after the launch, so the installer runs
                        ' once per product version.
                        RegistryKey.SetValue("Version", Application.ProductVersion)
                        Time1 = Stopwatch.StartNew()
                        ' The loop waits for two seconds while still processing window messages
                        ' through DoEvents.
                        Do Until Time1.Elapsed.TotalSeconds >= 2 ' Two-second delay.
                            Application.DoEvents() ' Yield to other processes.
                        Loop
                        MyEventLogWriteEntry("Driver installed", EventLogEntryType.Information)
                    Catch ex As Exception
                        MyEventLogWriteEntry("Error Registry Driver = " & Application.StartupPath & "\" & "vspdxp_install.exe", EventLogEntryType.Information)
                    End Try
                End If
                RegistryKey.Close()
            End If
        Catch
            MyEventLogWriteEntry("Error Registry Driver = " & Err.Description, EventLogEntryType.Error)
        End Try
    End Sub

End Class
