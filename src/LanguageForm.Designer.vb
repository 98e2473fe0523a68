<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageForm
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
        Me.CultureLabel = New System.Windows.Forms.Label()
        Me.CultureCombo = New System.Windows.Forms.ComboBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelCommandButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CultureLabel
        '
        Me.CultureLabel.Location = New System.Drawing.Point(12, 15)
        Me.CultureLabel.Name = "CultureLabel"
        Me.CultureLabel.Size = New System.Drawing.Size(60, 20)
        Me.CultureLabel.TabIndex = 0
        Me.CultureLabel.Text = "言語"
        '
        'CultureCombo
        '
        Me.CultureCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CultureCombo.FormattingEnabled = True
        Me.CultureCombo.Location = New System.Drawing.Point(78, 12)
        Me.CultureCombo.Name = "CultureCombo"
        Me.CultureCombo.Size = New System.Drawing.Size(150, 20)
        Me.CultureCombo.TabIndex = 1
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(72, 48)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 25)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelCommandButton
        '
        Me.CancelCommandButton.Location = New System.Drawing.Point(153, 48)
        Me.CancelCommandButton.Name = "CancelCommandButton"
        Me.CancelCommandButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelCommandButton.TabIndex = 3
        Me.CancelCommandButton.Text = "キャンセル"
        Me.CancelCommandButton.UseVisualStyleBackColor = True
        '
        'LanguageForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelCommandButton
        Me.ClientSize = New System.Drawing.Size(240, 85)
        Me.Controls.Add(Me.CultureLabel)
        Me.Controls.Add(Me.CultureCombo)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelCommandButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LanguageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "言語選択"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CultureLabel As System.Windows.Forms.Label
    Friend WithEvents CultureCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelCommandButton As System.Windows.Forms.Button

End Class
