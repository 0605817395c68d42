Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the device stand-in (stubs/devices) before the tests of the "Devices" collection and
''' stops it after them.
''' </summary>
Public Class DeviceFixture
    Implements IDisposable

    Public Shared ReadOnly Root As String = FindRoot()
    Private ReadOnly StandIn As Process

    Public Sub New()
        Dim Info As New ProcessStartInfo("python3", "stubs/devices/devices.py stubs/devices/devices.txt")
        Info.WorkingDirectory = Root
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        StandIn = Process.Start(Info)
        Do
            Dim Line As String = StandIn.StandardOutput.ReadLine()
            If Line Is Nothing Then Throw New InvalidOperationException("the device stand-in did not start")
            If Line = "ready" Then Exit Do
        Loop
        ' Its later lines are read away so that it never waits on a full pipe.
        Dim Drain As New Thread(Sub() StandIn.StandardOutput.ReadToEnd())
        Drain.IsBackground = True
        Drain.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandIn.Kill()
        StandIn.WaitForExit()
    End Sub

    Private Shared Function FindRoot() As String
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(Dir, "stubs", "devices"))
            Dir = Path.GetDirectoryName(Dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Dir
    End Function

    ''' <summary>Pumps the message loop until Condition holds or Seconds pass.</summary>
    Public Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(Seconds)
        Do Until Condition()
            If DateTime.Now > Deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function
End Class

<CollectionDefinition("Devices")>
Public Class DevicesCollection
    Implements ICollectionFixture(Of DeviceFixture)
End Class
