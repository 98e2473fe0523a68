<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class panelSettingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(panelSettingForm))
        Me.dansuuFrame = New System.Windows.Forms.GroupBox
        Me.linesCombo = New System.Windows.Forms.ComboBox
        Me.scrollFrame = New System.Windows.Forms.GroupBox
        Me.lineCheck3 = New System.Windows.Forms.CheckBox
        Me.lineCheck7 = New System.Windows.Forms.CheckBox
        Me.lineCheck6 = New System.Windows.Forms.CheckBox
        Me.lineCheck5 = New System.Windows.Forms.CheckBox
        Me.lineCheck4 = New System.Windows.Forms.CheckBox
        Me.lineCheck2 = New System.Windows.Forms.CheckBox
        Me.lineCheck1 = New System.Windows.Forms.CheckBox
        Me.lineCheck0 = New System.Windows.Forms.CheckBox
        Me.okCommandButton = New System.Windows.Forms.Button
        Me.deviceFrame = New System.Windows.Forms.GroupBox
        Me.deviceCombo = New System.Windows.Forms.ComboBox
        Me.dansuuFrame.SuspendLayout()
        Me.scrollFrame.SuspendLayout()
        Me.deviceFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'dansuuFrame
        '
        Me.dansuuFrame.Controls.Add(Me.linesCombo)
        resources.ApplyResources(Me.dansuuFrame, "dansuuFrame")
        Me.dansuuFrame.Name = "dansuuFrame"
        Me.dansuuFrame.TabStop = False
        '
        'linesCombo
        '
        Me.linesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.linesCombo.FormattingEnabled = True
        Me.linesCombo.Items.AddRange(New Object() {resources.GetString("linesCombo.Items"), resources.GetString("linesCombo.Items1"), resources.GetString("linesCombo.Items2"), resources.GetString("linesCombo.Items3"), resources.GetString("linesCombo.Items4"), resources.GetString("linesCombo.Items5"), resources.GetString("linesCombo.Items6"), resources.GetString("linesCombo.Items7")})
        resources.ApplyResources(Me.linesCombo, "linesCombo")
        Me.linesCombo.Name = "linesCombo"
        '
        'scrollFrame
        '
        Me.scrollFrame.Controls.Add(Me.lineCheck3)
        Me.scrollFrame.Controls.Add(Me.lineCheck7)
        Me.scrollFrame.Controls.Add(Me.lineCheck6)
        Me.scrollFrame.Controls.Add(Me.lineCheck5)
        Me.scrollFrame.Controls.Add(Me.lineCheck4)
        Me.scrollFrame.Controls.Add(Me.lineCheck2)
        Me.scrollFrame.Controls.Add(Me.lineCheck1)
        Me.scrollFrame.Controls.Add(Me.lineCheck0)
        resources.ApplyResources(Me.scrollFrame, "scrollFrame")
        Me.scrollFrame.Name = "scrollFrame"
        Me.scrollFrame.TabStop = False
        '
        'lineCheck3
        '
        resources.ApplyResources(Me.lineCheck3, "lineCheck3")
        Me.lineCheck3.Name = "lineCheck3"
        Me.lineCheck3.Tag = "0"
        Me.lineCheck3.UseVisualStyleBackColor = True
        '
        'lineCheck7
        '
        resources.ApplyResources(Me.lineCheck7, "lineCheck7")
        Me.lineCheck7.Name = "lineCheck7"
        Me.lineCheck7.Tag = "0"
        Me.lineCheck7.UseVisualStyleBackColor = True
        '
        'lineCheck6
        '
        resources.ApplyResources(Me.lineCheck6, "lineCheck6")
        Me.lineCheck6.Name = "lineCheck6"
        Me.lineCheck6.Tag = "0"
        Me.lineCheck6.UseVisualStyleBackColor = True
        '
        'lineCheck5
        '
        resources.ApplyResources(Me.lineCheck5, "lineCheck5")
        Me.lineCheck5.Name = "lineCheck5"
        Me.lineCheck5.Tag = "0"
        Me.lineCheck5.UseVisualStyleBackColor = True
        '
        'lineCheck4
        '
        resources.ApplyResources(Me.lineCheck4, "lineCheck4")
        Me.lineCheck4.Name = "lineCheck4"
        Me.lineCheck4.Tag = "0"
        Me.lineCheck4.UseVisualStyleBackColor = True
        '
        'lineCheck2
        '
        resources.ApplyResources(Me.lineCheck2, "lineCheck2")
        Me.lineCheck2.Name = "lineCheck2"
        Me.lineCheck2.Tag = "2"
        Me.lineCheck2.UseVisualStyleBackColor = True
        '
        'lineCheck1
        '
        resources.ApplyResources(Me.lineCheck1, "lineCheck1")
        Me.lineCheck1.Name = "lineCheck1"
        Me.lineCheck1.Tag = "1"
        Me.lineCheck1.UseVisualStyleBackColor = True
        '
        'lineCheck0
        '
        resources.ApplyResources(Me.lineCheck0, "lineCheck0")
        Me.lineCheck0.Name = "lineCheck0"
        Me.lineCheck0.Tag = "0"
        Me.lineCheck0.UseVisualStyleBackColor = True
        '
        'okCommandButton
        '
        resources.ApplyResources(Me.okCommandButton, "okCommandButton")
        Me.okCommandButton.Name = "okCommandButton"
        Me.okCommandButton.UseVisualStyleBackColor = True
        '
        'deviceFrame
        '
        Me.deviceFrame.Controls.Add(Me.deviceCombo)
        resources.ApplyResources(Me.deviceFrame, "deviceFrame")
        Me.deviceFrame.Name = "deviceFrame"
        Me.deviceFrame.TabStop = False
        '
        'deviceCombo
        '
        Me.deviceCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.deviceCombo.FormattingEnabled = True
        Me.deviceCombo.Items.AddRange(New Object() {resources.GetString("deviceCombo.Items"), resources.GetString("deviceCombo.Items1")})
        resources.ApplyResources(Me.deviceCombo, "deviceCombo")
        Me.deviceCombo.Name = "deviceCombo"
        '
        'panelSettingForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.deviceFrame)
        Me.Controls.Add(Me.okCommandButton)
        Me.Controls.Add(Me.scrollFrame)
        Me.Controls.Add(Me.dansuuFrame)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "panelSettingForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.dansuuFrame.ResumeLayout(False)
        Me.scrollFrame.ResumeLayout(False)
        Me.scrollFrame.PerformLayout()
        Me.deviceFrame.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dansuuFrame As System.Windows.Forms.GroupBox
    Friend WithEvents scrollFrame As System.Windows.Forms.GroupBox
    Friend WithEvents linesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents okCommandButton As System.Windows.Forms.Button
    Friend WithEvents lineCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck0 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck7 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck6 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck5 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck4 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents lineCheck3 As System.Windows.Forms.CheckBox
    Friend WithEvents deviceFrame As System.Windows.Forms.GroupBox
    Friend WithEvents deviceCombo As System.Windows.Forms.ComboBox
End Class
