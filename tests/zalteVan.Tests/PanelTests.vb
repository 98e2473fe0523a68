Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Exercises the path from a document to a panel: START.DAT record wrapping, USB export, TCP sends,
''' direct PC control and drag-and-drop sends. Sends go to PanelStandIn. PanelPort starts it once on
''' a free loopback port and it runs for the rest of the run. It writes what it receives into
''' panelDir, which App.Dispose deletes. The read tests use their own listeners, to show that reads
''' end instead of hanging.
''' </summary>
<Collection("app")>
Public Class PanelTests
    Friend Shared ReadOnly panelDir As String = Path.Combine(Path.GetTempPath(), "zalteVan-panel")
    Private Shared port As Integer = 0

    ''' <summary>
    ''' The panel stand-in, serving on a free port of 127.0.0.1 for the rest of the run.
    ''' </summary>
    Private Shared Function PanelPort() As Integer
        If port = 0 Then
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            Dim t As New Thread(Sub() PanelStandIn.PanelStandIn.Serve(port, panelDir, 384))
            t.IsBackground = True
            t.Start()
            Thread.Sleep(500)
        End If
        Return port
    End Function

    <Fact>
    Public Sub StartDatWrapsEachFrameInARecordAndCloses()
        ' Two frames (2, address, length, payload, 3, check) followed by one stray 0.
        Dim raw = New Byte() {2, 5, 1, &HAA, 3, 2 Xor 5 Xor 1 Xor &HAA Xor 3, 2, 6, 2, &HBB, &HCC, 3, 0, 0}
        Dim dat = MCB028.toStartDat(raw)
        ' Each frame gets a two-byte length, high byte first (0,6 then 0,7). The trailing 0 is
        ' dropped, and 0, &HF closes the file.
        Assert.Equal(New Byte() {0, 6, 2, 5, 1, &HAA, 3, raw(5), 0, 7, 2, 6, 2, &HBB, &HCC, 3, 0, &HF}, dat)
    End Sub

    <Fact>
    Public Sub UsbExportWritesStartAndLoopDat()
        App.Run(Sub()
                    OutputTests.TwoLineDocument()
                    Dim dir = Path.Combine(Path.GetTempPath(), "zalteVan-usb")
                    Directory.CreateDirectory(dir)
                    Using f As New FileoutForm()
                        ' Both writes must succeed and leave START.DAT and LOOP.DAT in dir.
                        Assert.True(f.startDatWrite(dir))
                        Assert.True(f.loopDatwrite(dir))
                    End Using
                    Dim dat = File.ReadAllBytes(Path.Combine(dir, "START.DAT"))
                    Assert.Equal(MCB028.toStartDat(startDatMake("")), dat)
                    Assert.Equal(&HF, CInt(dat.Last()))
                    Assert.Equal(loopDatMake(), File.ReadAllBytes(Path.Combine(dir, "LOOP.DAT")))
                    Directory.Delete(dir, True)
                End Sub)
    End Sub

    <Fact>
    Public Sub SendTransfersWhatUsbExportWritesAndPlays()
        App.Run(Sub()
                    OutputTests.TwoLineDocument()
                    ' The send passes "N", so the expected file is built with "N" too.
                    Dim expected = MCB028.toStartDat(startDatMake("N"))
                    Using f As New SendForm()
                        Assert.True(f.send("TCP", "127.0.0.1", CStr(PanelPort()), "test", "N"))
                    End Using
                    Assert.Equal(100, progress)
                    Assert.Equal(expected, File.ReadAllBytes(Path.Combine(panelDir, "START.DAT")))
                    Assert.Equal(loopDatMake(), File.ReadAllBytes(Path.Combine(panelDir, "LOOP.DAT")))
                    Assert.Contains("play", File.ReadAllText(Path.Combine(panelDir, "PLAY.LOG")))
                End Sub)
    End Sub

    <Fact>
    Public Sub SendToAPanelThatDoesNotListenFails()
        App.Run(Sub()
                    ' A port that was free a moment ago and now has no listener.
                    Dim probe As New TcpListener(IPAddress.Loopback, 0)
                    probe.Start()
                    Dim closed = CType(probe.LocalEndpoint, IPEndPoint).Port
                    probe.Stop()
                    Using f As New SendForm()
                        Assert.False(f.send("TCP", "127.0.0.1", CStr(closed), "test", "N"))
                    End Using
                End Sub)
    End Sub

    <Fact>
    Public Sub PcControlSendsTheGuCommandsAndGetsItsReadsAnswered()
        App.Run(Sub()
                    OutputTests.TwoLineDocument()
                    Dim direct = Path.Combine(panelDir, "DIRECT.BIN")
                    PanelPort()
                    If File.Exists(direct) Then File.Delete(direct)
                    GU.ifMode = "TCP"
                    GU.ipAddress = "127.0.0.1"
                    GU.tcpPort = PanelPort()
                    ' ifOpen returns 0 on success.
                    Assert.Equal(0, GU.ifOpen())
                    Dim watch = Diagnostics.Stopwatch.StartNew()
                    bmpMacroOut("")
                    GU.ifClose()
                    ' An unanswered read waits 3 s; there are more than ten of them.
                    Assert.True(watch.Elapsed.TotalSeconds < 20, watch.Elapsed.ToString())
                    Dim got = File.ReadAllBytes(direct)
                    Assert.True(OutputTests.FrameAt(got, 1, New Byte() {&H1F, &H28, &H65, &H10, 0, 0, 0}) >= 0)
                    Assert.True(OutputTests.FrameAt(got, 0, New Byte() {&H1F, &H28, &H65, &H10, 0, 0, 1}) >= 0)
                End Sub)
    End Sub
    <Fact>
    Public Sub ReadsEndWhenThePanelClosesTheConnectionOrNeverAnswers()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim g As New GU3000N With {.ifMode = "TCP", .ipAddress = "127.0.0.1", .tcpPort = CType(listener.LocalEndpoint, IPEndPoint).Port}
        Assert.Equal(0, g.ifOpen())
        ' The peer accepts and closes at once, so the read sees the connection end.
        listener.AcceptTcpClient().Close()
        listener.Stop()
        Dim read = Tasks.Task.Run(Function() g.IfIn(New Byte(3) {}, 1))
        ' The read must end, and report False, within the 10 s bound.
        Assert.True(read.Wait(10000))
        Assert.False(read.Result)
        Using peer As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            ' In UDP mode, tcpPort serves as the remote port; the peer never answers.
            g = New GU3000N With {.ifMode = "UDP", .ipAddress = "127.0.0.1", .tcpPort = CType(peer.Client.LocalEndPoint, IPEndPoint).Port}
            Assert.Equal(0, g.ifOpen())
            g.printCode(65)
            read = Tasks.Task.Run(Function() g.IfIn(New Byte(3) {}, 1))
            Assert.True(read.Wait(10000))
            Assert.False(read.Result)
        End Using
    End Sub

    <Fact>
    Public Sub StartDatDroppedOnAPanelButtonIsSentAsItIs()
        App.Run(Sub()
                    Dim s = zalteVan.My.MySettings.Default
                    Dim dropped = Path.Combine(Path.GetTempPath(), "START.DAT")
                    File.WriteAllBytes(dropped, MCB028.toStartDat(onOffMake(True)))
                    appMode = "MultiPanel"
                    s.commList = "P1;N;TCP;127.0.0.1;" & PanelPort() & ";True;false;false;false;false;false;false;false;false;false"
                    s.groupName = "all;;;;;;;;;"
                    Using f As New SendForm()
                        f.Show()
                        Dim button = f.UniPanel.Controls("Button0")
                        App.Invoke(f, "UniButton_DragDrop", button, New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {dropped}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                    End Using
                    ' The dropped file reaches the panel byte for byte.
                    Assert.Equal(File.ReadAllBytes(dropped), File.ReadAllBytes(Path.Combine(panelDir, "START.DAT")))
                    File.Delete(dropped)
                    ' Restores the mode from the saved settings.
                    appMode = s.appMode
                End Sub)
    End Sub
End Class
