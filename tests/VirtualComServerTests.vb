Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports Microsoft.Win32
Imports VirtualComServer

<Collection("Devices")>
Public Class VirtualComServerTests
    Implements IDisposable

    ''' <summary>
    ''' Written to the registry Settings key so readers of RemotingPort find this server;
    ''' XTVComReportsAServerThatDoesNotAnswer overrides it.
    ''' </summary>
    Private Const RemotingPort As Integer = 28383
    Private ReadOnly Proxy As RemoteServerClass

    ''' <summary>
    ''' Runs before every test: it stores the port, starts the remoting server, then builds a proxy.
    ''' The proxy only contacts the server when one of its methods is called.
    ''' </summary>
    Public Sub New()
        Registry.LocalMachine.CreateSubKey(MyRegKey & "\Settings").SetValue("RemotingPort", CStr(RemotingPort))
        InitializeRemoteServer(RemotingPort)
        Proxy = Activator.GetObject(GetType(RemoteServerClass), "tcp://localhost:" & RemotingPort & "/VirtualComServer")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the whole tree, including every COMn key a test wrote. Passing False avoids an
        ' exception when the key is already gone.
        Registry.LocalMachine.DeleteSubKeyTree(MyRegKey, False)
    End Sub

    ''' <summary>
    ''' Values are name/value pairs, e.g. ("RemoteName1", "pico-2") stores RemoteName1=pico-2 under
    ''' COMIndex. An odd count would index past the end at Values(i + 1).
    ''' </summary>
    Private Shared Sub SetPort(ByVal Index As Integer, ByVal ParamArray Values() As String)
        Dim Key As RegistryKey = Registry.LocalMachine.CreateSubKey(MyRegKey & "\COM" & Index)
        For i As Integer = 0 To Values.Length - 1 Step 2
            Key.SetValue(Values(i), Values(i + 1))
        Next
        Key.Close()
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method by name through reflection, so form event handlers run
    ''' without showing the form. An unknown name makes GetMethod return Nothing and the Invoke call
    ''' fail.
    ''' </summary>
    Private Shared Sub Run(ByVal Server As VirtualComServer.VirtualComServer, ByVal Name As String, ByVal ParamArray Arguments() As Object)
        GetType(VirtualComServer.VirtualComServer).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Server, Arguments)
    End Sub

    <Fact>
    Public Sub StartBridgesARegistryPortToTheDeviceAndCloseStopsIt()
        SetPort(77, "RemoteName1", "pico-2", "RemoteHost1", "127.0.0.2", "RemotePort1", "1002", "BaudrateEmulation", "0")
        Using Server As New VirtualComServer.VirtualComServer()
            Run(Server, "Form_Load", Server, EventArgs.Empty)
            ' Directly after Form_Load the port is only in StateOnStart. The test then waits for
            ' the device node and for COM(77) to report Connected.
            Assert.Equal(StateOnStart, ThreadComState(77))
            Assert.True(DeviceFixture.WaitFor(Function() File.Exists("/dev/COM77") And COM(77).Connected))
            ' A buffer size of 1 keeps FileStream from holding the written bytes back.
            Using Port As New FileStream("/dev/COM77", FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
                Port.Write(New Byte() {104, 101, 108, 108, 111}, 0, 5)
                Port.Flush()
                Dim Buffer(15) As Byte
                ' Read runs on a task so a device that never answers is bounded by WaitFor instead
                ' of blocking the test.
                Dim Reading As Task(Of Integer) = Task.Run(Function() Port.Read(Buffer, 0, 5))
                Assert.True(DeviceFixture.WaitFor(Function() Reading.IsCompleted))
                Assert.Equal("hello", Text.Encoding.ASCII.GetString(Buffer, 0, Reading.Result))
            End Using
            ' The server keeps copies of the transmitted and received bytes. The empty second
            ' GetReceive shows that reading the received record drains it.
            Assert.Equal("hello", Text.Encoding.ASCII.GetString(Proxy.GetTransmit(77)))
            Assert.Equal("hello", Text.Encoding.ASCII.GetString(Proxy.GetReceive(77)))
            Assert.Empty(Proxy.GetReceive(77))
            Assert.Equal("pico-2", Proxy.GetDisplay(77)("DisplayRemoteName"))

            Run(Server, "Form_Closing", Server, New FormClosingEventArgs(CloseReason.UserClosing, False))
            ' After closing, every entry of ThreadComState must be StateOnStop and the device node
            ' must be gone.
            Assert.DoesNotContain(ThreadComState, Function(State) State <> StateOnStop)
            Assert.False(File.Exists("/dev/COM77"))
        End Using
    End Sub

    <Fact>
    Public Sub RemoteServerClassKeepsThePortsInTheRegistry()
        ' Two remotes, of which only the second has a RemoteOption entry.
        Dim htRemote As New Hashtable From {{"RemoteName1", "pico-2"}, {"RemoteHost1", "127.0.0.2"}, {"RemotePort1", "1002"},
                                            {"RemoteName2", "xxr-3"}, {"RemoteHost2", "127.0.0.3"}, {"RemotePort2", "1003"}, {"RemoteOption2", "RAW"}}
        Dim htCom As New Hashtable From {{"LocalPort", ""}, {"PortTimeout", "5"}, {"CloseTimeout", "2"}, {"BaudrateEmulation", "0"}}
        Dim GotCom As Hashtable = Nothing, GotRemote As Hashtable = Nothing

        ' These calls return an empty string on success and an error text otherwise.
        Assert.Equal("", Proxy.SetRegistyCom(78, htCom, htRemote))
        Assert.Equal("", Proxy.GetRegistyCom2(78, GotCom, GotRemote))
        Assert.Equal(htCom.Count, GotCom.Count)
        ' After SetRegistyCom, six remote entries come back, so the option is not among them;
        ' after SetRegistyCom2 it reads back as RAW.
        Assert.Equal(6, GotRemote.Count)
        Assert.Equal("", Proxy.SetRegistyCom2(78, htCom, htRemote))
        Assert.Equal("", Proxy.GetRegistyCom2(78, GotCom, GotRemote))
        Assert.Equal("RAW", GotRemote("RemoteOption2"))
        Assert.Equal("", Proxy.GetRegistyCom(78, GotCom, GotRemote))
        Assert.Equal(6, GotRemote.Count)
        Assert.Equal("5", GotCom("PortTimeout"))

        ' ResetCom reloads the port from the registry: the first remote becomes the displayed
        ' host, and "5" seconds becomes 5 * TIMEOUT1SEKUNDE.
        Proxy.ResetCom(78)
        Assert.Equal("127.0.0.2", Proxy.GetDisplay(78)("DisplayRemoteHost"))
        Assert.Equal(5 * TIMEOUT1SEKUNDE, COM(78).PortTimeout)
        Proxy.SwitchRemote(78, "xxr-3", "127.0.0.3", "1003")
        Assert.Equal("127.0.0.3", Proxy.GetDisplay(78)("DisplayRemoteHost"))
        Assert.Equal("xxr-3", Proxy.GetDisplay(78)("DisplayRemoteName"))
        Assert.Equal("COM78", Proxy.GetAllComs())
        ' The port is configured but was never started, so its state is StateOnStop.
        Assert.Equal(StateOnStop, Proxy.GetCom()(78))

        Assert.Equal("", Proxy.DelRegistyCom(78))
        ' Once deleted, the port is reported as not configured by both delete and read, and port 0
        ' is refused outright.
        Assert.Equal("COM78 is not configured", Proxy.DelRegistyCom(78))
        Assert.Equal("COM78 is not configured", Proxy.GetRegistyCom(78, GotCom, GotRemote))
        Assert.Equal("COM0 is not a valid port", Proxy.SetRegistyCom(0, htCom, htRemote))
        Assert.Equal("", Proxy.GetAllComs())
        Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.2", RemotingPort).Close())
    End Sub

    <Fact>
    Public Sub XTVComSavesAMappingThatGetConfigReads()
        SetPort(1, "RemoteName1", "pico-2", "RemoteHost1", "127.0.0.2", "RemotePort1", "1002")
        Using VCom As New XTVCom()
            ' Expects CloseDialogs to report nothing while the form opens with COM1 already in the
            ' registry.
            Assert.Null(DeviceFixture.CloseDialogs(Sub() VCom.Show()))
            Assert.Equal("COM1", VCom.ListView1.Items(0).Text)
            ' With COM1 taken, filling in a device proposes COM2 and takes the name from the
            ' model's Device.
            VCom.ChangeValue("1003", New SolveTro.AKSNMP.sModel With {.IP = "127.0.0.3", .Device = "xxr-3"})
            Assert.Equal("COM2", VCom.TextBoxCom.Text)
            Assert.Equal("xxr-3", VCom.TextBoxName.Text)
            VCom.ButtonSave.PerformClick()
            Assert.Equal(2, VCom.ListView1.Items.Count)
            ' ReadCom loads COM2 from what ButtonSave wrote, so the checks below verify the stored
            ' mapping, not the form fields.
            ReadCom(2)
            Assert.True(COM(2).ReadyToGo)
            Assert.Equal("COM2", COM(2).DisplayComPort)
            Assert.Equal("127.0.0.3", COM(2).DisplayRemoteHost)
            Assert.Equal("1003", COM(2).DisplayRemotePort)
            Assert.Equal("xxr-3", COM(2).DisplayRemoteName)

            ' Deleting the selected COM1 row removes both the list entry and its registry key.
            VCom.ListView1.Items(0).Selected = True
            VCom.ButtonDelete.PerformClick()
            Assert.Equal("COM2", VCom.ListView1.Items(0).Text)
            Assert.Null(Registry.LocalMachine.OpenSubKey(MyRegKey & "\COM1"))
        End Using
    End Sub

    <Fact>
    Public Sub XTVComReportsAServerThatDoesNotAnswer()
        ' Points the form at a port where no server listens; CloseDialogs returns the dialog text,
        ' which must start with the message.
        Registry.LocalMachine.CreateSubKey(MyRegKey & "\Settings").SetValue("RemotingPort", "28399")
        Using VCom As New XTVCom()
            Assert.StartsWith("VirtualComServer does not answer", DeviceFixture.CloseDialogs(Sub() VCom.Show()))
        End Using
    End Sub

    <Fact>
    Public Sub AxVSPortAxForwardsEveryControlEvent()
        Dim Log As New List(Of String)
        Dim Ax As New AxVSPortLib.AxVSPortAx()
        AddHandler Ax.OnRxChar, Sub(s, e) Log.Add("RxChar " & e.count)
        AddHandler Ax.OnDTR, Sub(s, e) Log.Add("DTR " & e.dtr)
        AddHandler Ax.OnRTS, Sub(s, e) Log.Add("RTS " & e.rts)
        AddHandler Ax.OnRING, Sub(s, e) Log.Add("RING " & e.ring)
        AddHandler Ax.OnOpenClose, Sub(s, e) Log.Add("OpenClose " & e.opened)
        AddHandler Ax.OnTimeouts, Sub(s, e) Log.Add("Timeouts " & e.readIntervalTimeout & e.readTotalTimeoutMultiplier & e.readTotalTimeoutConstant & e.writeTotalTimeoutMultiplier & e.writeTotalTimeoutConstant)
        AddHandler Ax.OnLineControl, Sub(s, e) Log.Add("LineControl " & e.stopBits & e.parity & e.wordLength)
        AddHandler Ax.OnHandflow, Sub(s, e) Log.Add("Handflow " & e.controlHandShake & e.flowReplace & e.xOnLimit & e.xOffLimit)
        AddHandler Ax.OnSpecialChars, Sub(s, e) Log.Add("SpecialChars " & e.eofChar & e.errorChar & e.breakChar & e.eventChar & e.xOnChar & e.xOffChar)
        AddHandler Ax.OnBaudRate, Sub(s, e) Log.Add("BaudRate " & e.baudrate)
        AddHandler Ax.OnEvent, Sub(s, e) Log.Add("Event " & e.evtMask)
        AddHandler Ax.OnBreak, Sub(s, e) Log.Add("Break " & e.bBreak & (s Is Ax))

        ' The multicaster receives each _IVSPortAxEvents call and must raise the matching event on
        ' Ax.
        Dim Control As VSPortLib._IVSPortAxEvents = New AxVSPortLib.AxVSPortAxEventMulticaster(Ax)
        Control.OnRxChar(7)
        Control.OnDTR(True)
        Control.OnRTS(False)
        Control.OnRING(True)
        Control.OnOpenClose(True)
        Control.OnTimeouts(1, 2, 3, 4, 5)
        Control.OnLineControl(1, 2, 8)
        Control.OnHandflow(1, 2, 3, 4)
        Control.OnSpecialChars(1, 2, 3, 4, 5, 6)
        Control.OnBaudRate(9600)
        Control.OnEvent(4)
        Control.OnBreak(True)
        ' Arguments are joined without separators, e.g. OnTimeouts(1, 2, 3, 4, 5) logs "Timeouts
        ' 12345". The final "True" of "Break TrueTrue" shows the sender is Ax itself.
        Assert.Equal({"RxChar 7", "DTR True", "RTS False", "RING True", "OpenClose True", "Timeouts 12345", "LineControl 128",
                      "Handflow 1234", "SpecialChars 123456", "BaudRate 9600", "Event 4", "Break TrueTrue"}, Log)
    End Sub
End Class
