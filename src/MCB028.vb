''' <summary>
''' The MCB-028 controller: the START.DAT and LOOP.DAT files it plays, and their transfer over the
''' connection that SendForm opened on MCB (moduleAdd "", so bytes go out as they are).
''' A file is a list of records: 00, length, one panel frame (02, address, count, data, 03, xor);
''' 01, hi, lo (a wait); 04; and 0F closing the file.
''' The transfer: ESC "B" stops what the controller plays; ESC "S" and ESC "L", each followed by
''' the file's length in 4 bytes (low byte first) and the file, bring START.DAT and LOOP.DAT; ESC
''' "E" plays them. The controller answers each file and the play command with ACK (06).
''' </summary>
Module MCB028
    Private Const ESC As Byte = &H1B
    Private Const CHUNK As Integer = 1024

    ''' <summary>
    ''' Puts each frame of the stream that GU3000N buffered in BUF mode into a 00 record and closes
    ''' the file with 0F. Anything after the last whole frame (startDatMake's array keeps one byte
    ''' past the data) is left out.
    ''' </summary>
    Public Function toStartDat(ByVal data() As Byte) As Byte()
        Dim output As New List(Of Byte)
        Dim p As Integer = 0
        Dim frameLen As Integer
        Do While p + 2 <= UBound(data) AndAlso data(p) = &H2
            ' count data bytes plus STX, address, count, ETX and the check byte
            frameLen = data(p + 2) + 5
            If p + frameLen - 1 > UBound(data) Then Exit Do
            output.Add(&H0)
            output.Add(CByte(frameLen))
            For i As Integer = p To p + frameLen - 1
                output.Add(data(i))
            Next
            p = p + frameLen
        Loop
        output.Add(&HF)
        Return output.ToArray()
    End Function

    ''' <summary>
    ''' loopDatMake's records are already in the file's form.
    ''' </summary>
    Public Function toLoopDat(ByVal data() As Byte) As Byte()
        Return data
    End Function

    'ブレイク信号送信
    Public Sub brSend()
        MCB.ifOut(New Byte() {ESC, AscW("B"c)})
    End Sub

    'START.DAT送信（progress 5〜90）
    Public Sub startDatSend(ByVal bytes() As Byte)
        fileSend(AscW("S"c), bytes, 5, 90)
    End Sub

    'LOOP.DAT送信（progress 90〜100）
    Public Sub loopDatSend(ByVal bytes() As Byte)
        fileSend(AscW("L"c), bytes, 90, 100)
    End Sub

    '表示実行命令送信
    Public Sub exSend()
        MCB.ifOut(New Byte() {ESC, AscW("E"c)})
        waitAck()
    End Sub

    Private Sub fileSend(ByVal kind As Byte, ByVal bytes() As Byte, ByVal progressFrom As Integer, ByVal progressTo As Integer)
        Dim head() As Byte = {ESC, kind, 0, 0, 0, 0}
        BitConverter.GetBytes(bytes.Length).CopyTo(head, 2)
        MCB.ifOut(head)
        For p As Integer = 0 To bytes.Length - 1 Step CHUNK
            Dim part(Math.Min(CHUNK, bytes.Length - p) - 1) As Byte
            Array.Copy(bytes, p, part, 0, part.Length)
            MCB.ifOut(part)
            progress = progressFrom + (progressTo - progressFrom) * (p + part.Length) \ bytes.Length
            Application.DoEvents()
        Next
        waitAck()
        progress = progressTo
    End Sub

    ' The controller's ACK (06); IfIn gives up after its time-out when none comes.
    Private Sub waitAck()
        Dim reply(0) As Byte
        MCB.IfIn(reply, 3)
    End Sub
End Module
