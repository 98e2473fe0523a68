<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeSettingForm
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
        Me.ModeGroupBox = New System.Windows.Forms.GroupBox()
        Me.UsbMemoryOption = New System.Windows.Forms.RadioButton()
        Me.UniPanelOption = New System.Windows.Forms.RadioButton()
        Me.MultiPanelOption = New System.Windows.Forms.RadioButton()
        Me.DirectGroupBox = New System.Windows.Forms.GroupBox()
        Me.TcpDirectOption = New System.Windows.Forms.RadioButton()
        Me.ComDirectOption = New System.Windows.Forms.RadioButton()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelCommandButton = New System.Windows.Forms.Button()
        Me.ModeGroupBox.SuspendLayout()
        Me.DirectGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ModeGroupBox
        '
        Me.ModeGroupBox.Controls.Add(Me.UsbMemoryOption)
        Me.ModeGroupBox.Controls.Add(Me.UniPanelOption)
        Me.ModeGroupBox.Controls.Add(Me.MultiPanelOption)
        Me.ModeGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.ModeGroupBox.Name = "ModeGroupBox"
        Me.ModeGroupBox.Size = New System.Drawing.Size(230, 100)
        Me.ModeGroupBox.TabIndex = 0
        Me.ModeGroupBox.TabStop = False
        Me.ModeGroupBox.Text = "書出しモード"
        '
        'UsbMemoryOption
        '
        Me.UsbMemoryOption.Location = New System.Drawing.Point(12, 20)
        Me.UsbMemoryOption.Name = "UsbMemoryOption"
        Me.UsbMemoryOption.Size = New System.Drawing.Size(210, 22)
        Me.UsbMemoryOption.TabIndex = 0
        Me.UsbMemoryOption.Text = "USBメモリー"
        Me.UsbMemoryOption.UseVisualStyleBackColor = True
        '
        'UniPanelOption
        '
        Me.UniPanelOption.Location = New System.Drawing.Point(12, 44)
        Me.UniPanelOption.Name = "UniPanelOption"
        Me.UniPanelOption.Size = New System.Drawing.Size(210, 22)
        Me.UniPanelOption.TabIndex = 1
        Me.UniPanelOption.Text = "表示パネル（1台）"
        Me.UniPanelOption.UseVisualStyleBackColor = True
        '
        'MultiPanelOption
        '
        Me.MultiPanelOption.Location = New System.Drawing.Point(12, 68)
        Me.MultiPanelOption.Name = "MultiPanelOption"
        Me.MultiPanelOption.Size = New System.Drawing.Size(210, 22)
        Me.MultiPanelOption.TabIndex = 2
        Me.MultiPanelOption.Text = "表示パネル（複数台）"
        Me.MultiPanelOption.UseVisualStyleBackColor = True
        '
        'DirectGroupBox
        '
        Me.DirectGroupBox.Controls.Add(Me.TcpDirectOption)
        Me.DirectGroupBox.Controls.Add(Me.ComDirectOption)
        Me.DirectGroupBox.Location = New System.Drawing.Point(12, 118)
        Me.DirectGroupBox.Name = "DirectGroupBox"
        Me.DirectGroupBox.Size = New System.Drawing.Size(230, 76)
        Me.DirectGroupBox.TabIndex = 1
        Me.DirectGroupBox.TabStop = False
        Me.DirectGroupBox.Text = "PCからの通信制御"
        '
        'TcpDirectOption
        '
        Me.TcpDirectOption.Location = New System.Drawing.Point(12, 20)
        Me.TcpDirectOption.Name = "TcpDirectOption"
        Me.TcpDirectOption.Size = New System.Drawing.Size(210, 22)
        Me.TcpDirectOption.TabIndex = 0
        Me.TcpDirectOption.Text = "TCP"
        Me.TcpDirectOption.UseVisualStyleBackColor = True
        '
        'ComDirectOption
        '
        Me.ComDirectOption.Location = New System.Drawing.Point(12, 44)
        Me.ComDirectOption.Name = "ComDirectOption"
        Me.ComDirectOption.Size = New System.Drawing.Size(210, 22)
        Me.ComDirectOption.TabIndex = 1
        Me.ComDirectOption.Text = "COM"
        Me.ComDirectOption.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(86, 204)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 25)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelCommandButton
        '
        Me.CancelCommandButton.Location = New System.Drawing.Point(167, 204)
        Me.CancelCommandButton.Name = "CancelCommandButton"
        Me.CancelCommandButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelCommandButton.TabIndex = 3
        Me.CancelCommandButton.Text = "キャンセル"
        Me.CancelCommandButton.UseVisualStyleBackColor = True
        '
        'ModeSettingForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelCommandButton
        Me.ClientSize = New System.Drawing.Size(254, 241)
        Me.Controls.Add(Me.ModeGroupBox)
        Me.Controls.Add(Me.DirectGroupBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelCommandButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModeSettingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "書出しモード設定"
        Me.ModeGroupBox.ResumeLayout(False)
        Me.DirectGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ModeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UsbMemoryOption As System.Windows.Forms.RadioButton
    Friend WithEvents UniPanelOption As System.Windows.Forms.RadioButton
    Friend WithEvents MultiPanelOption As System.Windows.Forms.RadioButton
    Friend WithEvents DirectGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TcpDirectOption As System.Windows.Forms.RadioButton
    Friend WithEvents ComDirectOption As System.Windows.Forms.RadioButton
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelCommandButton As System.Windows.Forms.Button

End Class
