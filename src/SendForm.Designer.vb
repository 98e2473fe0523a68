<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SendForm))
        Me.ButtonG0 = New System.Windows.Forms.Button
        Me.ButtonG1 = New System.Windows.Forms.Button
        Me.ButtonG2 = New System.Windows.Forms.Button
        Me.ButtonG3 = New System.Windows.Forms.Button
        Me.ButtonG4 = New System.Windows.Forms.Button
        Me.SendStatus = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar
        Me.GGroupBox = New System.Windows.Forms.GroupBox
        Me.OffButtonG9 = New System.Windows.Forms.Button
        Me.OffButtonG4 = New System.Windows.Forms.Button
        Me.OnButtonG9 = New System.Windows.Forms.Button
        Me.OnButtonG4 = New System.Windows.Forms.Button
        Me.OffButtonG8 = New System.Windows.Forms.Button
        Me.OffButtonG3 = New System.Windows.Forms.Button
        Me.OnButtonG8 = New System.Windows.Forms.Button
        Me.OnButtonG3 = New System.Windows.Forms.Button
        Me.OffButtonG7 = New System.Windows.Forms.Button
        Me.OffButtonG2 = New System.Windows.Forms.Button
        Me.OnButtonG7 = New System.Windows.Forms.Button
        Me.OnButtonG2 = New System.Windows.Forms.Button
        Me.OffButtonG6 = New System.Windows.Forms.Button
        Me.OffButtonG1 = New System.Windows.Forms.Button
        Me.OnButtonG6 = New System.Windows.Forms.Button
        Me.OnButtonG1 = New System.Windows.Forms.Button
        Me.OffButtonG5 = New System.Windows.Forms.Button
        Me.OffButtonG0 = New System.Windows.Forms.Button
        Me.OnButtonG5 = New System.Windows.Forms.Button
        Me.OnButtonG0 = New System.Windows.Forms.Button
        Me.ButtonG5 = New System.Windows.Forms.Button
        Me.ButtonG6 = New System.Windows.Forms.Button
        Me.ButtonG7 = New System.Windows.Forms.Button
        Me.ButtonG8 = New System.Windows.Forms.Button
        Me.ButtonG9 = New System.Windows.Forms.Button
        Me.UGroupBox = New System.Windows.Forms.GroupBox
        Me.UniPanel = New System.Windows.Forms.Panel
        Me.UniButton = New System.Windows.Forms.Button
        Me.UniOnButton = New System.Windows.Forms.Button
        Me.UniOffButton = New System.Windows.Forms.Button
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.progressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SendStatus.SuspendLayout()
        Me.GGroupBox.SuspendLayout()
        Me.UGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonG0
        '
        Me.ButtonG0.AllowDrop = True
        resources.ApplyResources(Me.ButtonG0, "ButtonG0")
        Me.ButtonG0.Name = "ButtonG0"
        Me.ButtonG0.UseVisualStyleBackColor = True
        '
        'ButtonG1
        '
        Me.ButtonG1.AllowDrop = True
        resources.ApplyResources(Me.ButtonG1, "ButtonG1")
        Me.ButtonG1.Name = "ButtonG1"
        Me.ButtonG1.UseVisualStyleBackColor = True
        '
        'ButtonG2
        '
        Me.ButtonG2.AllowDrop = True
        resources.ApplyResources(Me.ButtonG2, "ButtonG2")
        Me.ButtonG2.Name = "ButtonG2"
        Me.ButtonG2.UseVisualStyleBackColor = True
        '
        'ButtonG3
        '
        Me.ButtonG3.AllowDrop = True
        resources.ApplyResources(Me.ButtonG3, "ButtonG3")
        Me.ButtonG3.Name = "ButtonG3"
        Me.ButtonG3.UseVisualStyleBackColor = True
        '
        'ButtonG4
        '
        Me.ButtonG4.AllowDrop = True
        resources.ApplyResources(Me.ButtonG4, "ButtonG4")
        Me.ButtonG4.Name = "ButtonG4"
        Me.ButtonG4.UseVisualStyleBackColor = True
        '
        'SendStatus
        '
        Me.SendStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.ProgressBar})
        resources.ApplyResources(Me.SendStatus, "SendStatus")
        Me.SendStatus.Name = "SendStatus"
        Me.SendStatus.SizingGrip = False
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        '
        'GGroupBox
        '
        Me.GGroupBox.Controls.Add(Me.OffButtonG9)
        Me.GGroupBox.Controls.Add(Me.OffButtonG4)
        Me.GGroupBox.Controls.Add(Me.OnButtonG9)
        Me.GGroupBox.Controls.Add(Me.OnButtonG4)
        Me.GGroupBox.Controls.Add(Me.OffButtonG8)
        Me.GGroupBox.Controls.Add(Me.OffButtonG3)
        Me.GGroupBox.Controls.Add(Me.OnButtonG8)
        Me.GGroupBox.Controls.Add(Me.OnButtonG3)
        Me.GGroupBox.Controls.Add(Me.OffButtonG7)
        Me.GGroupBox.Controls.Add(Me.OffButtonG2)
        Me.GGroupBox.Controls.Add(Me.OnButtonG7)
        Me.GGroupBox.Controls.Add(Me.OnButtonG2)
        Me.GGroupBox.Controls.Add(Me.OffButtonG6)
        Me.GGroupBox.Controls.Add(Me.OffButtonG1)
        Me.GGroupBox.Controls.Add(Me.OnButtonG6)
        Me.GGroupBox.Controls.Add(Me.OnButtonG1)
        Me.GGroupBox.Controls.Add(Me.OffButtonG5)
        Me.GGroupBox.Controls.Add(Me.OffButtonG0)
        Me.GGroupBox.Controls.Add(Me.OnButtonG5)
        Me.GGroupBox.Controls.Add(Me.OnButtonG0)
        Me.GGroupBox.Controls.Add(Me.ButtonG5)
        Me.GGroupBox.Controls.Add(Me.ButtonG6)
        Me.GGroupBox.Controls.Add(Me.ButtonG0)
        Me.GGroupBox.Controls.Add(Me.ButtonG7)
        Me.GGroupBox.Controls.Add(Me.ButtonG1)
        Me.GGroupBox.Controls.Add(Me.ButtonG8)
        Me.GGroupBox.Controls.Add(Me.ButtonG2)
        Me.GGroupBox.Controls.Add(Me.ButtonG9)
        Me.GGroupBox.Controls.Add(Me.ButtonG3)
        Me.GGroupBox.Controls.Add(Me.ButtonG4)
        resources.ApplyResources(Me.GGroupBox, "GGroupBox")
        Me.GGroupBox.Name = "GGroupBox"
        Me.GGroupBox.TabStop = False
        '
        'OffButtonG9
        '
        resources.ApplyResources(Me.OffButtonG9, "OffButtonG9")
        Me.OffButtonG9.Name = "OffButtonG9"
        Me.OffButtonG9.UseVisualStyleBackColor = True
        '
        'OffButtonG4
        '
        resources.ApplyResources(Me.OffButtonG4, "OffButtonG4")
        Me.OffButtonG4.Name = "OffButtonG4"
        Me.OffButtonG4.UseVisualStyleBackColor = True
        '
        'OnButtonG9
        '
        resources.ApplyResources(Me.OnButtonG9, "OnButtonG9")
        Me.OnButtonG9.Name = "OnButtonG9"
        Me.OnButtonG9.UseVisualStyleBackColor = True
        '
        'OnButtonG4
        '
        resources.ApplyResources(Me.OnButtonG4, "OnButtonG4")
        Me.OnButtonG4.Name = "OnButtonG4"
        Me.OnButtonG4.UseVisualStyleBackColor = True
        '
        'OffButtonG8
        '
        resources.ApplyResources(Me.OffButtonG8, "OffButtonG8")
        Me.OffButtonG8.Name = "OffButtonG8"
        Me.OffButtonG8.UseVisualStyleBackColor = True
        '
        'OffButtonG3
        '
        resources.ApplyResources(Me.OffButtonG3, "OffButtonG3")
        Me.OffButtonG3.Name = "OffButtonG3"
        Me.OffButtonG3.UseVisualStyleBackColor = True
        '
        'OnButtonG8
        '
        resources.ApplyResources(Me.OnButtonG8, "OnButtonG8")
        Me.OnButtonG8.Name = "OnButtonG8"
        Me.OnButtonG8.UseVisualStyleBackColor = True
        '
        'OnButtonG3
        '
        resources.ApplyResources(Me.OnButtonG3, "OnButtonG3")
        Me.OnButtonG3.Name = "OnButtonG3"
        Me.OnButtonG3.UseVisualStyleBackColor = True
        '
        'OffButtonG7
        '
        resources.ApplyResources(Me.OffButtonG7, "OffButtonG7")
        Me.OffButtonG7.Name = "OffButtonG7"
        Me.OffButtonG7.UseVisualStyleBackColor = True
        '
        'OffButtonG2
        '
        resources.ApplyResources(Me.OffButtonG2, "OffButtonG2")
        Me.OffButtonG2.Name = "OffButtonG2"
        Me.OffButtonG2.UseVisualStyleBackColor = True
        '
        'OnButtonG7
        '
        resources.ApplyResources(Me.OnButtonG7, "OnButtonG7")
        Me.OnButtonG7.Name = "OnButtonG7"
        Me.OnButtonG7.UseVisualStyleBackColor = True
        '
        'OnButtonG2
        '
        resources.ApplyResources(Me.OnButtonG2, "OnButtonG2")
        Me.OnButtonG2.Name = "OnButtonG2"
        Me.OnButtonG2.UseVisualStyleBackColor = True
        '
        'OffButtonG6
        '
        resources.ApplyResources(Me.OffButtonG6, "OffButtonG6")
        Me.OffButtonG6.Name = "OffButtonG6"
        Me.OffButtonG6.UseVisualStyleBackColor = True
        '
        'OffButtonG1
        '
        resources.ApplyResources(Me.OffButtonG1, "OffButtonG1")
        Me.OffButtonG1.Name = "OffButtonG1"
        Me.OffButtonG1.UseVisualStyleBackColor = True
        '
        'OnButtonG6
        '
        resources.ApplyResources(Me.OnButtonG6, "OnButtonG6")
        Me.OnButtonG6.Name = "OnButtonG6"
        Me.OnButtonG6.UseVisualStyleBackColor = True
        '
        'OnButtonG1
        '
        resources.ApplyResources(Me.OnButtonG1, "OnButtonG1")
        Me.OnButtonG1.Name = "OnButtonG1"
        Me.OnButtonG1.UseVisualStyleBackColor = True
        '
        'OffButtonG5
        '
        resources.ApplyResources(Me.OffButtonG5, "OffButtonG5")
        Me.OffButtonG5.Name = "OffButtonG5"
        Me.OffButtonG5.UseVisualStyleBackColor = True
        '
        'OffButtonG0
        '
        resources.ApplyResources(Me.OffButtonG0, "OffButtonG0")
        Me.OffButtonG0.Name = "OffButtonG0"
        Me.OffButtonG0.UseVisualStyleBackColor = True
        '
        'OnButtonG5
        '
        resources.ApplyResources(Me.OnButtonG5, "OnButtonG5")
        Me.OnButtonG5.Name = "OnButtonG5"
        Me.OnButtonG5.UseVisualStyleBackColor = True
        '
        'OnButtonG0
        '
        resources.ApplyResources(Me.OnButtonG0, "OnButtonG0")
        Me.OnButtonG0.Name = "OnButtonG0"
        Me.OnButtonG0.UseVisualStyleBackColor = True
        '
        'ButtonG5
        '
        Me.ButtonG5.AllowDrop = True
        resources.ApplyResources(Me.ButtonG5, "ButtonG5")
        Me.ButtonG5.Name = "ButtonG5"
        Me.ButtonG5.UseVisualStyleBackColor = True
        '
        'ButtonG6
        '
        Me.ButtonG6.AllowDrop = True
        resources.ApplyResources(Me.ButtonG6, "ButtonG6")
        Me.ButtonG6.Name = "ButtonG6"
        Me.ButtonG6.UseVisualStyleBackColor = True
        '
        'ButtonG7
        '
        Me.ButtonG7.AllowDrop = True
        resources.ApplyResources(Me.ButtonG7, "ButtonG7")
        Me.ButtonG7.Name = "ButtonG7"
        Me.ButtonG7.UseVisualStyleBackColor = True
        '
        'ButtonG8
        '
        Me.ButtonG8.AllowDrop = True
        resources.ApplyResources(Me.ButtonG8, "ButtonG8")
        Me.ButtonG8.Name = "ButtonG8"
        Me.ButtonG8.UseVisualStyleBackColor = True
        '
        'ButtonG9
        '
        Me.ButtonG9.AllowDrop = True
        resources.ApplyResources(Me.ButtonG9, "ButtonG9")
        Me.ButtonG9.Name = "ButtonG9"
        Me.ButtonG9.UseVisualStyleBackColor = True
        '
        'UGroupBox
        '
        Me.UGroupBox.Controls.Add(Me.UniPanel)
        resources.ApplyResources(Me.UGroupBox, "UGroupBox")
        Me.UGroupBox.Name = "UGroupBox"
        Me.UGroupBox.TabStop = False
        '
        'UniPanel
        '
        resources.ApplyResources(Me.UniPanel, "UniPanel")
        Me.UniPanel.Name = "UniPanel"
        '
        'UniButton
        '
        Me.UniButton.AllowDrop = True
        resources.ApplyResources(Me.UniButton, "UniButton")
        Me.UniButton.Name = "UniButton"
        Me.UniButton.UseVisualStyleBackColor = True
        '
        'UniOnButton
        '
        Me.UniOnButton.Image = My.Resources.active
        resources.ApplyResources(Me.UniOnButton, "UniOnButton")
        Me.UniOnButton.Name = "UniOnButton"
        Me.UniOnButton.UseVisualStyleBackColor = True
        '
        'UniOffButton
        '
        Me.UniOffButton.Image = My.Resources.sleep
        resources.ApplyResources(Me.UniOffButton, "UniOffButton")
        Me.UniOffButton.Name = "UniOffButton"
        Me.UniOffButton.UseVisualStyleBackColor = True
        '
        'progressTimer
        '
        Me.progressTimer.Interval = 200
        '
        'SendForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.UGroupBox)
        Me.Controls.Add(Me.UniOffButton)
        Me.Controls.Add(Me.GGroupBox)
        Me.Controls.Add(Me.UniButton)
        Me.Controls.Add(Me.UniOnButton)
        Me.Controls.Add(Me.SendStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SendForm"
        Me.SendStatus.ResumeLayout(False)
        Me.SendStatus.PerformLayout()
        Me.GGroupBox.ResumeLayout(False)
        Me.UGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonG0 As System.Windows.Forms.Button
    Friend WithEvents ButtonG1 As System.Windows.Forms.Button
    Friend WithEvents ButtonG2 As System.Windows.Forms.Button
    Friend WithEvents ButtonG3 As System.Windows.Forms.Button
    Friend WithEvents ButtonG4 As System.Windows.Forms.Button
    Friend WithEvents SendStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents GGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UniButton As System.Windows.Forms.Button
    Friend WithEvents UniOnButton As System.Windows.Forms.Button
    Friend WithEvents UniOffButton As System.Windows.Forms.Button
    Friend WithEvents OffButtonG4 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG4 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG3 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG3 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG2 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG2 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG1 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG1 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG0 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG0 As System.Windows.Forms.Button
    Friend WithEvents UniPanel As System.Windows.Forms.Panel
    Friend WithEvents OffButtonG9 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG9 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG8 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG8 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG7 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG7 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG6 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG6 As System.Windows.Forms.Button
    Friend WithEvents OffButtonG5 As System.Windows.Forms.Button
    Friend WithEvents OnButtonG5 As System.Windows.Forms.Button
    Friend WithEvents ButtonG5 As System.Windows.Forms.Button
    Friend WithEvents ButtonG6 As System.Windows.Forms.Button
    Friend WithEvents ButtonG7 As System.Windows.Forms.Button
    Friend WithEvents ButtonG8 As System.Windows.Forms.Button
    Friend WithEvents ButtonG9 As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents progressTimer As System.Windows.Forms.Timer
End Class
