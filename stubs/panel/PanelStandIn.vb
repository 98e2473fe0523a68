' Stand-in for a display panel on the network: the MCB-028 controller with its GU-series VFD
' modules. It is a plain device stand-in that shows nothing. It listens on a TCP port of 127.0.0.1,
' keeps what it receives in a folder, and answers the reads the program waits for. It computes
' nothing that the program computes.
'
'   mono PanelStandIn.exe <port> <folder> [dots]
'
' From SendForm (MCB028's transfer): ESC "B" (break), ESC "S" / ESC "L" + 4-byte length (low byte
' first) + the file, kept as START.DAT / LOOP.DAT, and ESC "E" (play), logged in PLAY.LOG; each
' file and the play command are answered with ACK (06).
' From ControlForm (GU commands sent directly): frames of 02, address, count, data, 03, xor,
' appended to DIRECT.BIN. A read is answered as the module answers it: the dot count read
' (1F 28 65 40 40/41, also the dummy read) with 6 bytes whose characters 4 to 6 are the dot count
' (dots, default 384, or 32 for the height), the user mode entry (1F 28 65 01 "IN") and the memory
' switch or port reads (1F 28 65 04, 1F 28 70 20) with 4 bytes.
Public Module PanelStandIn
    Private Const ESC As Integer = &H1B
    Private ReadOnly ACK() As Byte = {&H6}

    Public Sub Main(ByVal args() As String)
        Dim dots As Integer = 384
        If args.Length > 2 Then dots = CInt(args(2))
        Serve(CInt(args(0)), args(1), dots)
    End Sub

    ''' <summary>
    ''' Serves one connection after another, for ever.
    ''' </summary>
    Public Sub Serve(ByVal port As Integer, ByVal folder As String, ByVal dots As Integer)
        Directory.CreateDirectory(folder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("panel stand-in on 127.0.0.1:" & port & ", keeping data in " & folder)
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Try
                    Do While Take(stream, folder, dots)
                    Loop
                Catch ex As IOException
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Takes one command or frame; False when the connection has closed.
    ''' </summary>
    Private Function Take(ByVal stream As Stream, ByVal folder As String, ByVal dots As Integer) As Boolean
        Dim b As Integer = stream.ReadByte()
        If b < 0 Then Return False
        If b = ESC Then
            Dim cmd As Char = ChrW(ReadBytes(stream, 1)(0))
            Select Case cmd
                Case "S"c, "L"c
                    Dim length As Integer = BitConverter.ToInt32(ReadBytes(stream, 4), 0)
                    Dim name As String = If(cmd = "S"c, "START.DAT", "LOOP.DAT")
                    File.WriteAllBytes(Path.Combine(folder, name), ReadBytes(stream, length))
                    Console.WriteLine("received " & name & " (" & length & " bytes)")
                    stream.Write(ACK, 0, 1)
                Case "E"c
                    File.AppendAllText(Path.Combine(folder, "PLAY.LOG"), "play" & vbLf)
                    Console.WriteLine("play")
                    stream.Write(ACK, 0, 1)
                Case Else
                    Console.WriteLine("break")
            End Select
        ElseIf b = &H2 Then
            Dim head() As Byte = ReadBytes(stream, 2)
            Dim rest() As Byte = ReadBytes(stream, head(1) + 2)
            Using f As New FileStream(Path.Combine(folder, "DIRECT.BIN"), FileMode.Append)
                f.WriteByte(CByte(b))
                f.Write(head, 0, 2)
                f.Write(rest, 0, rest.Length)
            End Using
            Dim reply() As Byte = Answer(rest, head(1), dots)
            If reply IsNot Nothing Then stream.Write(reply, 0, reply.Length)
        End If
        Return True
    End Function

    Private Function Answer(ByVal data() As Byte, ByVal count As Integer, ByVal dots As Integer) As Byte()
        If count < 4 OrElse data(0) <> &H1F OrElse data(1) <> &H28 Then Return Nothing
        If data(2) = &H65 AndAlso data(3) = &H40 AndAlso count >= 5 Then
            Return Text.Encoding.ASCII.GetBytes("GU " & If(data(4) = &H41, 32, dots).ToString("000"))
        End If
        If (data(2) = &H65 AndAlso (data(3) = &H1 OrElse data(3) = &H4)) OrElse (data(2) = &H70 AndAlso data(3) = &H20) Then
            Return New Byte() {&H1F, &H28, data(2), 0}
        End If
        Return Nothing
    End Function

    Private Function ReadBytes(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        Do While got < count
            Dim n As Integer = stream.Read(buf, got, count - got)
            If n <= 0 Then Throw New IOException("connection closed")
            got += n
        Loop
        Return buf
    End Function
End Module
