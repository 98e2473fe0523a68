<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommSettingForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CommSettingForm))
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.TcpOption = New System.Windows.Forms.RadioButton
        Me.ComOption = New System.Windows.Forms.RadioButton
        Me.OkButton = New System.Windows.Forms.Button
        Me.TcpPanel = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tcpPortTextBox = New System.Windows.Forms.TextBox
        Me.ipAddressTextBox = New System.Windows.Forms.TextBox
        Me.ComPanel = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.commSettingTextBox = New System.Windows.Forms.TextBox
        Me.commPortComboBox = New System.Windows.Forms.ComboBox
        Me.CommList = New System.Windows.Forms.DataGridView
        Me.GTextBox1 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GTextBox2 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GTextBox3 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.GTextBox4 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.GTextBox5 = New System.Windows.Forms.TextBox
        Me.GGroupBox = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.GTextBox10 = New System.Windows.Forms.TextBox
        Me.GTextBox9 = New System.Windows.Forms.TextBox
        Me.GTextBox8 = New System.Windows.Forms.TextBox
        Me.GTextBox7 = New System.Windows.Forms.TextBox
        Me.GTextBox6 = New System.Windows.Forms.TextBox
        Me.UniGroupBox = New System.Windows.Forms.GroupBox
        Me.helpLabel = New System.Windows.Forms.Label
        Me.TcpPanel.SuspendLayout()
        Me.ComPanel.SuspendLayout()
        CType(Me.CommList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GGroupBox.SuspendLayout()
        Me.UniGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TcpOption
        '
        resources.ApplyResources(Me.TcpOption, "TcpOption")
        Me.TcpOption.Name = "TcpOption"
        Me.TcpOption.TabStop = True
        Me.TcpOption.UseVisualStyleBackColor = True
        '
        'ComOption
        '
        resources.ApplyResources(Me.ComOption, "ComOption")
        Me.ComOption.Name = "ComOption"
        Me.ComOption.TabStop = True
        Me.ComOption.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "OkButton")
        Me.OkButton.Name = "OkButton"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TcpPanel
        '
        Me.TcpPanel.Controls.Add(Me.Label2)
        Me.TcpPanel.Controls.Add(Me.Label1)
        Me.TcpPanel.Controls.Add(Me.tcpPortTextBox)
        Me.TcpPanel.Controls.Add(Me.ipAddressTextBox)
        resources.ApplyResources(Me.TcpPanel, "TcpPanel")
        Me.TcpPanel.Name = "TcpPanel"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tcpPortTextBox
        '
        resources.ApplyResources(Me.tcpPortTextBox, "tcpPortTextBox")
        Me.tcpPortTextBox.Name = "tcpPortTextBox"
        '
        'ipAddressTextBox
        '
        resources.ApplyResources(Me.ipAddressTextBox, "ipAddressTextBox")
        Me.ipAddressTextBox.Name = "ipAddressTextBox"
        '
        'ComPanel
        '
        Me.ComPanel.Controls.Add(Me.Label4)
        Me.ComPanel.Controls.Add(Me.Label3)
        Me.ComPanel.Controls.Add(Me.commSettingTextBox)
        Me.ComPanel.Controls.Add(Me.commPortComboBox)
        resources.ApplyResources(Me.ComPanel, "ComPanel")
        Me.ComPanel.Name = "ComPanel"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'commSettingTextBox
        '
        resources.ApplyResources(Me.commSettingTextBox, "commSettingTextBox")
        Me.commSettingTextBox.Name = "commSettingTextBox"
        '
        'commPortComboBox
        '
        resources.ApplyResources(Me.commPortComboBox, "commPortComboBox")
        Me.commPortComboBox.FormattingEnabled = True
        Me.commPortComboBox.Name = "commPortComboBox"
        '
        'CommList
        '
        Me.CommList.AllowDrop = True
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CommList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.CommList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle22.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CommList.DefaultCellStyle = DataGridViewCellStyle22
        resources.ApplyResources(Me.CommList, "CommList")
        Me.CommList.Name = "CommList"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CommList.RowHeadersDefaultCellStyle = DataGridViewCellStyle23
        Me.CommList.RowTemplate.Height = 21
        '
        'GTextBox1
        '
        resources.ApplyResources(Me.GTextBox1, "GTextBox1")
        Me.GTextBox1.Name = "GTextBox1"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'GTextBox2
        '
        resources.ApplyResources(Me.GTextBox2, "GTextBox2")
        Me.GTextBox2.Name = "GTextBox2"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'GTextBox3
        '
        resources.ApplyResources(Me.GTextBox3, "GTextBox3")
        Me.GTextBox3.Name = "GTextBox3"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GTextBox4
        '
        resources.ApplyResources(Me.GTextBox4, "GTextBox4")
        Me.GTextBox4.Name = "GTextBox4"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'GTextBox5
        '
        resources.ApplyResources(Me.GTextBox5, "GTextBox5")
        Me.GTextBox5.Name = "GTextBox5"
        '
        'GGroupBox
        '
        Me.GGroupBox.Controls.Add(Me.Label10)
        Me.GGroupBox.Controls.Add(Me.Label11)
        Me.GGroupBox.Controls.Add(Me.Label12)
        Me.GGroupBox.Controls.Add(Me.Label13)
        Me.GGroupBox.Controls.Add(Me.Label14)
        Me.GGroupBox.Controls.Add(Me.GTextBox10)
        Me.GGroupBox.Controls.Add(Me.GTextBox9)
        Me.GGroupBox.Controls.Add(Me.GTextBox8)
        Me.GGroupBox.Controls.Add(Me.GTextBox7)
        Me.GGroupBox.Controls.Add(Me.GTextBox6)
        Me.GGroupBox.Controls.Add(Me.Label9)
        Me.GGroupBox.Controls.Add(Me.GTextBox5)
        Me.GGroupBox.Controls.Add(Me.Label8)
        Me.GGroupBox.Controls.Add(Me.GTextBox4)
        Me.GGroupBox.Controls.Add(Me.Label7)
        Me.GGroupBox.Controls.Add(Me.GTextBox3)
        Me.GGroupBox.Controls.Add(Me.Label6)
        Me.GGroupBox.Controls.Add(Me.GTextBox2)
        Me.GGroupBox.Controls.Add(Me.GTextBox1)
        Me.GGroupBox.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.GGroupBox, "GGroupBox")
        Me.GGroupBox.Name = "GGroupBox"
        Me.GGroupBox.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'GTextBox10
        '
        resources.ApplyResources(Me.GTextBox10, "GTextBox10")
        Me.GTextBox10.Name = "GTextBox10"
        '
        'GTextBox9
        '
        resources.ApplyResources(Me.GTextBox9, "GTextBox9")
        Me.GTextBox9.Name = "GTextBox9"
        '
        'GTextBox8
        '
        resources.ApplyResources(Me.GTextBox8, "GTextBox8")
        Me.GTextBox8.Name = "GTextBox8"
        '
        'GTextBox7
        '
        resources.ApplyResources(Me.GTextBox7, "GTextBox7")
        Me.GTextBox7.Name = "GTextBox7"
        '
        'GTextBox6
        '
        resources.ApplyResources(Me.GTextBox6, "GTextBox6")
        Me.GTextBox6.Name = "GTextBox6"
        '
        'UniGroupBox
        '
        Me.UniGroupBox.Controls.Add(Me.ComPanel)
        Me.UniGroupBox.Controls.Add(Me.TcpOption)
        Me.UniGroupBox.Controls.Add(Me.ComOption)
        Me.UniGroupBox.Controls.Add(Me.TcpPanel)
        resources.ApplyResources(Me.UniGroupBox, "UniGroupBox")
        Me.UniGroupBox.Name = "UniGroupBox"
        Me.UniGroupBox.TabStop = False
        '
        'helpLabel
        '
        resources.ApplyResources(Me.helpLabel, "helpLabel")
        Me.helpLabel.Name = "helpLabel"
        '
        'CommSettingForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.helpLabel)
        Me.Controls.Add(Me.UniGroupBox)
        Me.Controls.Add(Me.GGroupBox)
        Me.Controls.Add(Me.CommList)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CommSettingForm"
        Me.TcpPanel.ResumeLayout(False)
        Me.TcpPanel.PerformLayout()
        Me.ComPanel.ResumeLayout(False)
        Me.ComPanel.PerformLayout()
        CType(Me.CommList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GGroupBox.ResumeLayout(False)
        Me.GGroupBox.PerformLayout()
        Me.UniGroupBox.ResumeLayout(False)
        Me.UniGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TcpOption As System.Windows.Forms.RadioButton
    Friend WithEvents ComOption As System.Windows.Forms.RadioButton
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TcpPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tcpPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ipAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ComPanel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents commSettingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents commPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CommList As System.Windows.Forms.DataGridView
    Friend WithEvents GTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GTextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GTextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GTextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents GGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UniGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GTextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents GTextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents GTextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents GTextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents GTextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents helpLabel As System.Windows.Forms.Label
End Class
