' Edits the sequence of step messages on the line of icfPanel chosen by editDan. editStep(editDan)
' is the cursor into that line's stepmessage array, and stepNum is how many slots are in use. Each
' handler swaps, moves, inserts or deletes steps, then calls icfPanel.display to redraw. Insert
' and delete also enable the overwrite-save menu item. The form also writes danNum and the linef
' flags to settings, and it closes only when changedSaveCheck allows it.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub stepLeftCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepLeftCommand.Click

        ' Swaps the current step with the previous one, using clones, and the cursor follows the
        ' moved step. For example, with the cursor at 3, steps 2 and 3 trade places and the cursor
        ' becomes 2. Tag records the position as "Line,dan,step".
        If editStep(editDan) >= 1 Then
            Dim sm As StepMessageClass = icfPanel.line(editDan).stepmessage(editStep(editDan) - 1).Clone()
            icfPanel.line(editDan).stepmessage(editStep(editDan) - 1) = icfPanel.line(editDan).stepmessage(editStep(editDan)).Clone()
            icfPanel.line(editDan).stepmessage(editStep(editDan)) = sm.Clone()
            editStep(editDan) -= 1
            Me.mesTextBox.Tag = "Line," & editDan & "," & editStep(editDan)
            icfPanel.display()
        End If
    End Sub

    Private Sub stepRightCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepRightCommand.Click
        ' The bound stepNum-2 keeps editStep+1 inside the used slots. With stepNum 5, a cursor at
        ' 3 swaps with 4, but a cursor at 4 is refused.
        If editStep(editDan) <= icfPanel.line(editDan).stepNum - 2 Then
            Dim sm As StepMessageClass = icfPanel.line(editDan).stepmessage(editStep(editDan) + 1).Clone()
            icfPanel.line(editDan).stepmessage(editStep(editDan) + 1) = icfPanel.line(editDan).stepmessage(editStep(editDan)).Clone()
            icfPanel.line(editDan).stepmessage(editStep(editDan)) = sm.Clone()
            editStep(editDan) += 1
            Me.mesTextBox.Tag = "Line," & editDan & "," & editStep(editDan)
            icfPanel.display()
        End If
    End Sub

    Private Sub stepMoveRightCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepMoveRightCommand.Click
        ' The cursor stops at the last used slot, stepNum-1.
        If editStep(editDan) < icfPanel.line(editDan).stepNum - 1 Then
            editStep(editDan) += 1
            icfPanel.display()
        End If

    End Sub

    Private Sub stepMoveLeftCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepMoveLeftCommand.Click
        If editStep(editDan) >= 1 Then
            editStep(editDan) -= 1
            icfPanel.display()
        End If
    End Sub

    Private Sub stepIncCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepIncCommand.Click
        ' A line holds at most 50 steps.
        If icfPanel.line(editDan).stepNum >= 50 Then
            Return
        End If
        icfPanel.line(editDan).stepNum += 1
        上書き保存SToolStripMenuItem.Enabled = True
        ' Walks backward from the new end so no slot is overwritten before it is copied. With
        ' stepNum now 6 and the cursor at 2, slot 5 takes 4 and slot 4 takes 3, which frees slot
        ' 3.
        For i As Integer = icfPanel.line(editDan).stepNum - 1 To editStep(editDan) + 2 Step -1
            icfPanel.line(editDan).stepmessage(i) = icfPanel.line(editDan).stepmessage(i - 1)
        Next
        icfPanel.line(editDan).stepmessage(editStep(editDan) + 1) = New StepMessageClass
        ' With Ctrl held, the new step is a clone of the current step that takes its text and font
        ' from mesTextBox.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            icfPanel.line(editDan).stepmessage(editStep(editDan) + 1) = icfPanel.line(editDan).stepmessage(editStep(editDan)).Clone()
            icfPanel.line(editDan).stepmessage(editStep(editDan) + 1).text = Me.mesTextBox.Text
            icfPanel.line(editDan).stepmessage(editStep(editDan) + 1).font = Me.mesTextBox.Font
        End If

        ' The cursor moves onto the inserted step.
        editStep(editDan) += 1
        icfPanel.display()

    End Sub

    Private Sub stepDecCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepDecCommand.Click
        ' Every line keeps at least one step.
        If icfPanel.line(editDan).stepNum < 2 Then
            Return
        End If
        ' Shifts later steps down one slot over the cursor's step, which removes it.
        For i As Integer = editStep(editDan) + 1 To icfPanel.line(editDan).stepNum - 1
            icfPanel.line(editDan).stepmessage(i - 1) = icfPanel.line(editDan).stepmessage(i)
        Next
        icfPanel.line(editDan).stepNum -= 1
        上書き保存SToolStripMenuItem.Enabled = True
        ' If the last step was deleted, the cursor moves back to the new last step. For example,
        ' when stepNum drops from 4 to 3, a cursor at 3 becomes 2.
        If editStep(editDan) > icfPanel.line(editDan).stepNum - 1 Then
            editStep(editDan) -= 1
        End If
        ' Clears the Tag and, after redrawing and syncing, hides the text box so it no longer
        ' points at the removed step.
        Me.mesTextBox.Tag = ""
        icfPanel.display()
        icfPanel.browserStartSync(editDan)
        Me.mesTextBox.Visible = False
    End Sub

    Public Sub saveMySettings()
        My.Settings.danNum = icfPanel.danNum
        ' Stores each linef flag as "1" or "0" in one comma-joined string with DANMAX+1 entries.
        Dim linefStrs(DANMAX) As String
        For i As Integer = 0 To DANMAX
            If icfPanel.linef(i) Then
                linefStrs(i) = "1"
            Else
                linefStrs(i) = "0"
            End If
        Next
        My.Settings.linefstr = Join(linefStrs, ",")
        My.Settings.Save()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The window closes only when changedSaveCheck returns True. In that case tmpDir is
        ' permanently deleted and End stops the process; otherwise closing is cancelled.
        If changedSaveCheck() = True Then
            My.Settings.Save()
            My.Computer.FileSystem.DeleteDirectory(tmpDir, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End
        Else
            ' 閉じるのをキャンセルする
            e.Cancel = True
        End If
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
End Class
