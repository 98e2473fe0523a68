''' <summary>
''' Writes START.DAT and then LOOP.DAT into the folder shown in PathLabel, all inside the Load
''' handler on the UI thread, and updates the progress bar between steps. Before the next step runs,
''' completedStop confirms each write. Tag starts as "Cancel" and becomes "OK" only after both files
''' succeed, and the form closes itself on every path.
''' </summary>
Public Class FileoutForm

    Private Sub FileoutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Showing the form early and calling Refresh and DoEvents lets the status strip paint
        ' before the blocking writes begin.
        Me.Show
        ToolStripStatusLabel1.AutoSize = False
        ToolStripStatusLabel1.Size = New Size (100,StatusStrip1.Height \ 2)
        ToolStripProgressBar1.AutoSize = False
        ToolStripProgressBar1.Size = New Size (265,StatusStrip1.Height \ 2)
        ToolStripProgressBar1.Value = 0
        Tag = "Cancel"
        Refresh
        Application.DoEvents
        ToolStripStatusLabel1.Text = My.Resources.exporting
        ToolStripProgressBar1.Value = 20
        Refresh
        Application.DoEvents

        'start.dat
        If Not startDatWrite(PathLabel.Text) Then
            ' If the START.DAT write fails, the form closes with no message and Tag still
            ' "Cancel", and LOOP.DAT is never attempted.
            Me.Close
            Exit Sub
        End If
        ' Example: FromRate 65536 gives 65536 / 262144 * 100 = 25, shown as 25%. Rounding keeps
        ' one decimal, with halves going away from zero.
        Form1.Statusmes.Text = My.Resources.exported & "  " & My.Resources.dataspace  & Math.Round(FromRate /262144 * 100,1,MidpointRounding.AwayFromZero) & "%"
        Form1.Refresh
        ToolStripProgressBar1.Value = 60
        Refresh
        Application.DoEvents

        If Not loopDatwrite(PathLabel.Text) Then
            MsgBox(PathLabel.Text & "\LOOP.DAT " & My.Resources.failedcreate, MsgBoxStyle.Exclamation+MsgBoxStyle.OkOnly, My.Resources.failed)            
        Else
            ToolStripProgressBar1.Value = 80
            StatusStrip1.Refresh
            Refresh
            Application.DoEvents
            Tag = "OK"
            ToolStripProgressBar1.Value = 100
            ' The one-second pauses keep the full bar visible before the form closes.
            Threading.Thread.Sleep(1000)
            Refresh
            Application.DoEvents
            Threading.Thread.Sleep(1000)
            Close
            Exit Sub
        End If
           
        ' Reached only after the LOOP.DAT failure message, so Tag is still "Cancel" here.
        Close     

    End Sub

    Public Function startDatWrite(byval path as String) as Boolean
        Using sw As New System.IO.StreamWriter(path & "\START.DAT")
            Dim bw As New System.IO.BinaryWriter(sw.BaseStream)
            bw.Write(MCB028.toStartDat(codeModule.startDatMake("")))
        End Using
        If completedStop(path & "\START.DAT",10) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function loopDatwrite(byval path as String) as Boolean
        Using sw As New System.IO.StreamWriter(path & "\LOOP.DAT")
            Dim bw As New System.IO.BinaryWriter(sw.BaseStream)
            bw.Write(MCB028.toLoopDat(codeModule.loopDatMake))
        End Using
        If completedStop(path & "\LOOP.DAT",10) Then
            Return True
        Else
            Return False
        End If
    End Function
            
    ''' <summary>
    ''' Tries to open the file for reading with no sharing up to timeoutSec times, sleeping one
    ''' second after each failure, so a value of 10 waits about ten seconds. It returns True only
    ''' after an open has succeeded, and it closes that handle first.
    ''' </summary>
    Public Function completedStop(Byval filename As String, Byval timeoutSec As Integer) as Boolean
        Dim ios As System.IO.Stream = Nothing
        For i as Integer = 0 To timeoutSec -1
            Try
                ios = System.IO.File.Open(filename, IO.FileMode.Open,  IO.FileAccess.Read, IO.FileShare.None)
                If Not ios Is Nothing Then
                    Exit For
                End If
            Catch ex As Exception
                Threading.Thread.Sleep(1000)
            End Try
        Next
        If Not ios Is Nothing Then
            ios.Close()
            Return True
        Else
            Return false
        End If
    End Function
End Class
