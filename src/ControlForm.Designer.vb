<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LoopSendButton = New System.Windows.Forms.Button()
        Me.StartSendButton = New System.Windows.Forms.Button()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.Label = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.Status.SuspendLayout()
        Me.SuspendLayout()
        '
        'LoopSendButton
        '
        Me.LoopSendButton.Location = New System.Drawing.Point(179, 1)
        Me.LoopSendButton.Name = "LoopSendButton"
        Me.LoopSendButton.Size = New System.Drawing.Size(182, 25)
        Me.LoopSendButton.TabIndex = 14
        Me.LoopSendButton.Text = "再生"
        Me.LoopSendButton.UseVisualStyleBackColor = True
        '
        'StartSendButton
        '
        Me.StartSendButton.Location = New System.Drawing.Point(0, 1)
        Me.StartSendButton.Name = "StartSendButton"
        Me.StartSendButton.Size = New System.Drawing.Size(182, 25)
        Me.StartSendButton.TabIndex = 13
        Me.StartSendButton.Text = "登録"
        Me.StartSendButton.UseVisualStyleBackColor = True
        '
        'Status
        '
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Label, Me.ProgressBar})
        Me.Status.Location = New System.Drawing.Point(0, 26)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(360, 23)
        Me.Status.SizingGrip = False
        Me.Status.TabIndex = 15
        Me.Status.Text = "StatusStrip1"
        '
        'Label
        '
        Me.Label.AutoSize = False
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(200, 18)
        Me.Label.Text = "Label"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(157, 17)
        '
        'ControlForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(360, 49)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.LoopSendButton)
        Me.Controls.Add(Me.StartSendButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ControlForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PCからの通信制御"
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LoopSendButton As System.Windows.Forms.Button
    Friend WithEvents StartSendButton As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.StatusStrip
    Friend WithEvents Label As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar

End Class
