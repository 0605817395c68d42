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

    ''' <summary>Asks IP by SNMP; False when it gives no answer within Seconds.</summary>
    Public Shared Function Query(ByVal IP As String, ByRef m As SolveTro.AKSNMP.sModel, Optional ByVal Seconds As Double = 3) As Boolean
        Dim SNMP As New SolveTro.AKSNMP()
        Dim Answer As SolveTro.AKSNMP.sModel = Nothing
        Dim Answered As Boolean
        AddHandler SNMP.onDataArrival, Sub(Model, From)
                                           Answer = Model
                                           Answered = True
                                       End Sub
        SNMP.Ping(IP)
        WaitFor(Function() Answered, Seconds)
        SNMP.Close()
        m = Answer
        Return Answered
    End Function

    ''' <summary>
    ''' Runs Action while closing every modal window it opens; returns the text of the last
    ''' XTDialog message, Nothing when none came.
    ''' </summary>
    Public Shared Function CloseDialogs(ByVal Action As Action) As String
        Dim Text As String = Nothing
        Dim Closer As New System.Windows.Forms.Timer()
        Closer.Interval = 100
        AddHandler Closer.Tick, Sub()
                                    For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If Not Dialog.Modal Then Continue For
                                        If TypeOf Dialog Is ObbeVan.XTDialog Then Text = CType(Dialog, ObbeVan.XTDialog).Message.Text
                                        Dialog.Close()
                                    Next
                                End Sub
        Closer.Start()
        Action()
        Closer.Stop()
        Closer.Dispose()
        Return Text
    End Function
End Class

<CollectionDefinition("Devices")>
Public Class DevicesCollection
    Implements ICollectionFixture(Of DeviceFixture)
End Class
