Imports System.IO
Imports System.Threading.Tasks
Imports ObbeVan
Imports SolveTro

<Collection("Devices")>
Public Class ObbeVanTests

    <Fact>
    Public Sub ScanHandsEveryDeviceOfTheRangeToTheCallback()
        Dim Found As New List(Of String)
        Using Scan As New XTScanIPv4()
            ' Set before Show so the range boxes default from it: the start is this address, and
            ' the end is its first three parts plus ".254".
            Scan.MyIPV4Address = "127.0.0.1"
            Scan.onDataArrival = New XTScanIPv4.MyCallback(Sub(m, IP) Found.Add(IP & " " & m.Model))
            Scan.Show()
            Assert.Equal("127.0.0.1", Scan.TextBoxStart.Text)
            Assert.Equal("127.0.0.254", Scan.TextBoxEnd.Text)
            Scan.TextBoxEnd.Text = "127.0.0.20"
            Scan.ButtonScan.PerformClick()
            ' The result is ignored on purpose; on a timeout, the next assertion shows which
            ' answers did or did not arrive.
            DeviceFixture.WaitFor(Function() Found.Count = 7, 3)
            ' Sorted because answers may come back in any order.
            Assert.Equal({"127.0.0.2 XT-PICO-XXL", "127.0.0.3 NORNERIO-CUSTOMER-XXR", "127.0.0.4 NORNERIO-COMPOINT-II-AS",
                          "127.0.0.5 PRINTER", "127.0.0.6 UNKNOWN", "127.0.0.7 XT-NANO-XXL", "127.0.0.8 XT-PICO-XXL"}, Found.OrderBy(Function(f) f))
            Assert.Equal("20 addresses scanned, 7 answered", Scan.LabelResult.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ScanRefusesAMalformedOrReversedRange()
        Dim Found As Integer
        Using Scan As New XTScanIPv4()
            Scan.onDataArrival = New XTScanIPv4.MyCallback(Sub(m, IP) Found += 1)
            Scan.Show()
            ' Without MyIPV4Address, the start box is left empty.
            Assert.Equal("", Scan.TextBoxStart.Text)
            ' The three ranges are a start with only three parts, an end whose last part is 256,
            ' and a start above the end. Each one must raise a dialog, so CloseDialogs returns
            ' text.
            For Each Range As String() In New String()() {New String() {"127.0.0", "127.0.0.9"}, New String() {"127.0.0.1", "127.0.0.256"}, New String() {"127.0.0.9", "127.0.0.1"}}
                Scan.TextBoxStart.Text = Range(0)
                Scan.TextBoxEnd.Text = Range(1)
                Assert.NotNull(DeviceFixture.CloseDialogs(Sub() Scan.ButtonScan.PerformClick()))
            Next
            ' Pumps messages for half a second so that a scan started by mistake would have time
            ' to call back.
            DeviceFixture.WaitFor(Function() False, 0.5)
            Assert.Equal(0, Found)
            Assert.Equal("", Scan.LabelResult.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SetIPMovesTheDeviceNamedByItsMAC()
        Dim Deleted As New List(Of String)
        Dim m As AKSNMP.sModel = Nothing
        Using SetIP As New XTSetIPV4()
            ' Records each key the window asks its owner to remove.
            AddHandler SetIP.onDeleteEntry, Sub(Key) Deleted.Add(Key)
            SetIP.MyIPV4Address = "127.0.0.1"
            SetIP.Show()
            Assert.True(DeviceFixture.Query("127.0.0.6", m))
            ' Loads the queried device's MAC and address into the window.
            SetIP.ChangeValue(m)
            Assert.Equal("00:0A:5C:10:00:06", SetIP.LabelMACValue.Text)
            Assert.Equal("127.0.0.6", SetIP.TextBoxIP.Text)
            SetIP.TextBoxIP.Text = "127.0.0.60"
            ' The success dialog must name the new address, and the old key must have been removed
            ' once.
            Assert.Contains("127.0.0.60", DeviceFixture.CloseDialogs(Sub() SetIP.ButtonSet.PerformClick()))
            Assert.Equal({"127.0.0.6"}, Deleted)
            Assert.True(DeviceFixture.Query("127.0.0.60", m))
            Assert.Equal("router-6", m.Device)
            ' Within one second, the device no longer answers at its old address.
            Assert.False(DeviceFixture.Query("127.0.0.6", m, 1))

            SetIP.TextBoxIP.Text = "127.0.0.6"
            DeviceFixture.CloseDialogs(Sub() SetIP.ButtonSet.PerformClick())
            Assert.Equal({"127.0.0.6", "127.0.0.60"}, Deleted)
            Assert.True(DeviceFixture.Query("127.0.0.6", m))
        End Using
    End Sub

    <Fact>
    Public Sub SetIPRefusesWithoutDeviceOrWithABadAddressOrMask()
        Dim Deleted As Integer
        Dim m As AKSNMP.sModel = Nothing
        Using SetIP As New XTSetIPV4()
            AddHandler SetIP.onDeleteEntry, Sub(Key) Deleted += 1
            SetIP.Show()
            ' Pressing Set before any device is loaded must give a dialog asking to choose one.
            Assert.Contains("choose a device", DeviceFixture.CloseDialogs(Sub() SetIP.ButtonSet.PerformClick()))
            Assert.True(DeviceFixture.Query("127.0.0.5", m))
            SetIP.ChangeValue(m)
            ' A non-numeric last part is refused before the mask is looked at.
            SetIP.TextBoxIP.Text = "127.0.0.x"
            Assert.Contains("new address", DeviceFixture.CloseDialogs(Sub() SetIP.ButtonSet.PerformClick()))
            SetIP.TextBoxIP.Text = "127.0.0.50"
            ' A mask whose one-bits are not contiguous is refused.
            SetIP.TextBoxMask.Text = "255.0.255.0"
            Assert.Contains("subnet mask", DeviceFixture.CloseDialogs(Sub() SetIP.ButtonSet.PerformClick()))
            ' None of the refusals removed an entry, and the device still answers at its address.
            Assert.Equal(0, Deleted)
            Assert.True(DeviceFixture.Query("127.0.0.5", m))
        End Using
    End Sub

    ''' <summary>
    ''' Wires all three hooks before Show and ChangeValue, writes the update file, and clicks Update
    ''' with dialogs closed. Message gets the last dialog text, or Nothing. The window is returned
    ''' still open so the caller disposes it with Using.
    ''' </summary>
    Private Function RunUpdate(ByVal m As AKSNMP.sModel, ByVal Deleted As List(Of String), ByVal Arrived As List(Of String), ByRef Message As String) As XTUpdate
        Dim Update As New XTUpdate()
        AddHandler Update.onDeleteEntry, Sub(Key) Deleted.Add(Key)
        AddHandler Update.onGetEntry, AddressOf GetEntry
        Update.onDataArrival = New XTUpdate.MyCallback(Sub(Model, IP) Arrived.Add(IP & " " & Model.Release))
        Update.Show()
        Update.ChangeValue(m)
        ' The assertions expect release R9.99, which matches this file name.
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "R9.99.REL")
        ' 1300 bytes that count up and wrap, kept in byte range by And 255; for example, i = 300
        ' gives 44.
        File.WriteAllBytes(FileName, Enumerable.Range(0, 1300).Select(Function(i) CByte(i And 255)).ToArray())
        Update.TextBoxFile.Text = FileName
        Message = DeviceFixture.CloseDialogs(Sub() Update.ButtonUpdate.PerformClick())
        Return Update
    End Function

    ''' <summary>
    ''' Handler for onGetEntry. It is ByRef, so its change to Version reaches the window and marks
    ''' that the list's fourth column came from this callback.
    ''' </summary>
    Private Sub GetEntry(ByVal Key As String, ByRef m As AKSNMP.sModel)
        m.Version = "read back"
    End Sub

    <Fact>
    Public Sub UpdateSendsTheFileAndShowsTheNewRelease()
        Dim Deleted As New List(Of String), Arrived As New List(Of String), Message As String = Nothing
        Dim m As AKSNMP.sModel = Nothing
        Assert.True(DeviceFixture.Query("127.0.0.7", m))
        m.Reachable = True
        Using Update As XTUpdate = RunUpdate(m, Deleted, Arrived, Message)
            Assert.Null(Message)
            ' A successful update removes the device's entry once and reports the new release
            ' once.
            Assert.Equal({"127.0.0.7"}, Deleted)
            Assert.Equal({"127.0.0.7 R9.99"}, Arrived)
            Dim Item As ListViewItem = Update.ListView1.Items("127.0.0.7")
            ' Sub-item 2 holds the release and sub-item 3 the value from GetEntry, and the
            ' progress bar ends full.
            Assert.Equal("R9.99", Item.SubItems(2).Text)
            Assert.Equal("read back", Item.SubItems(3).Text)
            Assert.Equal(100, Update.ProgressBar1.Value)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateToASilentAddressEndsWithATimeOut()
        Dim Deleted As New List(Of String), Arrived As New List(Of String), Message As String = Nothing
        Dim m As New AKSNMP.sModel With {.IP = "127.0.0.99", .Model = "XT-PICO-XXL", .UpdateFile = "*.REL"}
        Using Update As XTUpdate = RunUpdate(m, Deleted, Arrived, Message)
            ' The time-out shows up as a dialog, and neither hook is called.
            Assert.Contains("time-out", Message)
            Assert.Empty(Deleted)
            Assert.Empty(Arrived)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateFileDialogFiltersByTheModelsUpdateFile()
        Using Update As New XTUpdate()
            Update.Show()
            Update.ChangeValue(New AKSNMP.sModel With {.IP = "127.0.0.2", .UpdateFile = "*.REL"})
            ' Clicking the file button sets the filter. The model's UpdateFile serves as both the
            ' description and the pattern, and an empty UpdateFile falls back to "*.*".
            DeviceFixture.CloseDialogs(Sub() Update.ButtonFile.PerformClick())
            Assert.Equal("*.REL|*.REL", Update.OpenFileDialog1.Filter)
            Update.ChangeValue(New AKSNMP.sModel With {.IP = "127.0.0.4", .UpdateFile = ""})
            DeviceFixture.CloseDialogs(Sub() Update.ButtonFile.PerformClick())
            Assert.Equal("*.*|*.*", Update.OpenFileDialog1.Filter)
        End Using
    End Sub
End Class

<Collection("Devices")>
Public Class TerminalTests

    ''' <summary>
    ''' Types Text into the terminal the way the window gets keys: the key-down message goes through
    ''' PreProcessMessage, where the form may take it, and only then the box gets it and its character.
    ''' </summary>
    Private Shared Sub Type(ByVal Terminal As XTConnect, ByVal Text As String)
        Dim Box As TextBox = Terminal.TextBoxTerminal
        ' WndProc is not public, so it is reached through reflection.
        Dim WndProc As Reflection.MethodInfo = GetType(TextBox).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each c As Char In Text
            ' &H100 is a key-down message. It carries the upper-cased character as the key code,
            ' which for letters matches the virtual-key code; vbCr stays 13, the Enter key.
            Dim KeyDown As Message = Message.Create(Box.Handle, &H100, New IntPtr(AscW(Char.ToUpper(c))), IntPtr.Zero)
            ' When PreProcessMessage returns True, the form has taken the key, and neither message
            ' reaches the box.
            If Box.PreProcessMessage(KeyDown) Then Continue For
            WndProc.Invoke(Box, New Object() {KeyDown})
            ' &H102 is the character message, carrying the character as typed.
            WndProc.Invoke(Box, New Object() {Message.Create(Box.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
        Next
    End Sub

    <Fact>
    Public Sub ConnectShowsWhatTheDevicePortSendsBack()
        Using Connect As New XTConnect()
            Connect.Show()
            ' ChangeValue connects at once, which the button shows by offering Disconnect.
            Connect.ChangeValue("127.0.0.3", "1003")
            Assert.Equal("Dis&connect", Connect.ButtonConnect.Text)
            Type(Connect, "hello" & vbCr)
            ' The failure message shows the terminal text actually received.
            Assert.True(DeviceFixture.WaitFor(Function() Connect.TextBoxTerminal.Text = "hello" & vbCrLf), Connect.TextBoxTerminal.Text)
            Connect.ButtonConnect.PerformClick()
            Assert.Equal("&Connect", Connect.ButtonConnect.Text)
            ' After disconnecting, typed text is neither sent nor shown.
            Type(Connect, "more")
            DeviceFixture.WaitFor(Function() False, 0.3)
            Assert.Equal("hello" & vbCrLf, Connect.TextBoxTerminal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectReportsARefusedPortAndAMissingField()
        Using Connect As New XTConnect()
            Connect.Show()
            ' A refused port is reported as "address port: " followed by the error.
            Assert.Matches("127.0.0.2 1999: .*refused", DeviceFixture.CloseDialogs(Sub() Connect.ChangeValue("127.0.0.2", "1999")))
            Assert.Equal("&Connect", Connect.ButtonConnect.Text)
            Connect.ComboPort.Text = ""
            Assert.Equal("Please enter Address and Port.", DeviceFixture.CloseDialogs(Sub() Connect.ButtonConnect.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub TelnetShowsTheGreetingWithoutNegotiationAndAnswersALine()
        Dim m As SolveTro.AKSNMP.sModel = Nothing
        Assert.True(DeviceFixture.Query("127.0.0.2", m))
        Using Telnet As New XTTelnet()
            Telnet.Show()
            Telnet.ChangeValue(m)
            ' Telnet defaults to port 23.
            Assert.Equal("23", Telnet.ComboPort.Text)
            ' Waits for the "> " prompt that ends the greeting.
            Assert.True(DeviceFixture.WaitFor(Function() Telnet.TextBoxTerminal.Text.EndsWith("> ")))
            Assert.StartsWith("Welcome to pico-2 (NORNERIO-STACK-XXL", Telnet.TextBoxTerminal.Text)
            Type(Telnet, "status" & vbCr)
            ' The typed line comes back after the prompt, followed by a new prompt.
            Assert.True(DeviceFixture.WaitFor(Function() Telnet.TextBoxTerminal.Text.EndsWith("> status" & vbCrLf & "> ")), Telnet.TextBoxTerminal.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Subclass that exposes Received, which takes a buffer and a byte count and returns the text
    ''' to show.
    ''' </summary>
    Private Class TelnetText
        Inherits XTTelnet

        Public Function ShownText(ByVal ParamArray Data() As Byte) As String
            Return Received(Data, Data.Length)
        End Function
    End Class

    <Fact>
    Public Sub TelnetShowsAnEscaped255AndHidesSubnegotiations()
        Using Telnet As New TelnetText()
            ' 255 255 is an escaped data byte 255. 255 250 opens a subnegotiation, so the 24 after
            ' it is hidden.
            Assert.Equal("A" & ChrW(255) & "B", Telnet.ShownText(65, 255, 255, 66, 255, 250, 24))
            ' The leading 1 is still hidden because the subnegotiation from the previous call
            ' stays open until 255 240. After C, the three-byte command 255 252 1 is hidden,
            ' leaving "CD".
            Assert.Equal("CD", Telnet.ShownText(1, 255, 240, 67, 255, 252, 1, 68))
            ' An option offer, 255 251 1, must not raise a dialog.
            Assert.Null(DeviceFixture.CloseDialogs(Sub() Telnet.ShownText(255, 251, 1)))
        End Using
    End Sub

    <Fact>
    Public Sub SerialSendsAndReceivesThroughAPseudoTerminalPair()
        ' Stale links are removed so the wait below sees only the links socat creates.
        IO.File.Delete("/tmp/xtserial-a")
        IO.File.Delete("/tmp/xtserial-b")
        Dim Pair As Process = Process.Start("socat", "pty,raw,echo=0,link=/tmp/xtserial-a pty,raw,echo=0,link=/tmp/xtserial-b")
        Try
            Assert.True(DeviceFixture.WaitFor(Function() IO.File.Exists("/tmp/xtserial-a") And IO.File.Exists("/tmp/xtserial-b")))
            ' A buffer size of 1 makes writes on the far end go out at once.
            Using Serial As New XTSerial(), Other As New IO.FileStream("/tmp/xtserial-b", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
                Serial.Show()
                Serial.ComboAddress.Text = "/tmp/xtserial-none"
                ' A missing device is reported with its path and the default 9600 baud.
                Assert.Contains("/tmp/xtserial-none 9600: ", DeviceFixture.CloseDialogs(Sub() Serial.ButtonConnect.PerformClick()))
                Serial.ComboAddress.Text = "/tmp/xtserial-a"
                Serial.ButtonConnect.PerformClick()
                Assert.Equal("&Close", Serial.ButtonConnect.Text)
                ' The bytes 80 73 78 71 spell "PING".
                Other.Write(New Byte() {80, 73, 78, 71}, 0, 4)
                Other.Flush()
                Assert.True(DeviceFixture.WaitFor(Function() Serial.TextBoxTerminal.Text = "PING"))
                Type(Serial, "pong")
                Dim Buffer(15) As Byte
                ' Reads until four bytes have arrived, since each typed key goes out on its own
                ' and may come in a separate read.
                Dim Reading As Task(Of Integer) = Task.Run(Function()
                                                               ' Each typed key goes out on its own.
                                                               Dim Count As Integer = 0
                                                               Do While Count < 4
                                                                   Count += Other.Read(Buffer, Count, 4 - Count)
                                                               Loop
                                                               Return Count
                                                           End Function)
                Assert.True(DeviceFixture.WaitFor(Function() Reading.IsCompleted))
                Assert.Equal("pong", Text.Encoding.ASCII.GetString(Buffer, 0, Reading.Result))
            End Using
        Finally
            ' Killed in Finally so socat does not outlive a failed test.
            Pair.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub BrowserIsPointedAtTheDevice()
        Using Browser As New XTBrowser()
            Browser.Show()
            Browser.ChangeValue(New SolveTro.AKSNMP.sModel With {.IP = "127.0.0.2"})
            Assert.Equal("Browser - http://127.0.0.2/", Browser.Text)
            ' An IPv6 address is put in brackets in the URL.
            Browser.ChangeValue(New SolveTro.AKSNMP.sModel With {.IP = "::1"})
            Assert.Equal("Browser - http://[::1]/", Browser.Text)
        End Using
    End Sub
End Class
