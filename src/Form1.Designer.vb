Partial Class Form1
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.新規作成NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.開くOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.閉じるCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.上書き保存SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.名前を付けて保存AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.画像ファイルの管理BToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.通信設定CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.パネル設定CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.書出しモード設定MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.初期インポートIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ページアクションのインポートPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ラインアクションのインポートLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewMessageChimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.言語選択MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.書出しOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.USBメモリーへの書出しUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.表示パネルへの通信登録PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PCからの通信制御PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.バージョン情報VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.開発用ログLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.デバッグ用情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.panelFrame = New System.Windows.Forms.GroupBox
        Me.lineFrame7 = New System.Windows.Forms.GroupBox
        Me.scrollImage7 = New System.Windows.Forms.PictureBox
        Me.lineFrame6 = New System.Windows.Forms.GroupBox
        Me.scrollImage = New System.Windows.Forms.PictureBox
        Me.lineFrame5 = New System.Windows.Forms.GroupBox
        Me.scrollImage5 = New System.Windows.Forms.PictureBox
        Me.lineFrame4 = New System.Windows.Forms.GroupBox
        Me.scrollImage4 = New System.Windows.Forms.PictureBox
        Me.lineFrame3 = New System.Windows.Forms.GroupBox
        Me.scrollImage3 = New System.Windows.Forms.PictureBox
        Me.lineFrame2 = New System.Windows.Forms.GroupBox
        Me.scrollImage2 = New System.Windows.Forms.PictureBox
        Me.lineFrame1 = New System.Windows.Forms.GroupBox
        Me.scrollImage1 = New System.Windows.Forms.PictureBox
        Me.lineFrame0 = New System.Windows.Forms.GroupBox
        Me.scrollImage0 = New System.Windows.Forms.PictureBox
        Me.PageTimeLineFrame = New System.Windows.Forms.GroupBox
        Me.pageDecCommand = New System.Windows.Forms.Button
        Me.pageIncCommand = New System.Windows.Forms.Button
        Me.pageMoverightCommand = New System.Windows.Forms.Button
        Me.pageMoveLeftCommand = New System.Windows.Forms.Button
        Me.pageRightCommand = New System.Windows.Forms.Button
        Me.pageLeftCommand = New System.Windows.Forms.Button
        Me.PageLabel = New System.Windows.Forms.Label
        Me.pageSlider = New System.Windows.Forms.TrackBar
        Me.PageEditFrame = New System.Windows.Forms.GroupBox
        Me.fontCommand = New System.Windows.Forms.Button
        Me.bmpCombo = New System.Windows.Forms.ComboBox
        Me.pageActionCombo = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LineTimeLineFrame = New System.Windows.Forms.GroupBox
        Me.stepDecCommand = New System.Windows.Forms.Button
        Me.stepIncCommand = New System.Windows.Forms.Button
        Me.stepMoveRightCommand = New System.Windows.Forms.Button
        Me.stepMoveLeftCommand = New System.Windows.Forms.Button
        Me.stepRightCommand = New System.Windows.Forms.Button
        Me.stepLeftCommand = New System.Windows.Forms.Button
        Me.stepLabel = New System.Windows.Forms.Label
        Me.stepSlider = New System.Windows.Forms.TrackBar
        Me.LineEditFrame = New System.Windows.Forms.GroupBox
        Me.lFontCommand = New System.Windows.Forms.Button
        Me.lBmpCombo = New System.Windows.Forms.ComboBox
        Me.lineActionCombo = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ClearPictureBox = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.Statusmes = New System.Windows.Forms.ToolStripStatusLabel
        Me.mesTextBox = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.DummyButton = New System.Windows.Forms.Button
        Me.MenuStrip1.SuspendLayout()
        Me.panelFrame.SuspendLayout()
        Me.lineFrame7.SuspendLayout()
        CType(Me.scrollImage7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame6.SuspendLayout()
        CType(Me.scrollImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame5.SuspendLayout()
        CType(Me.scrollImage5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame4.SuspendLayout()
        CType(Me.scrollImage4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame3.SuspendLayout()
        CType(Me.scrollImage3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame2.SuspendLayout()
        CType(Me.scrollImage2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame1.SuspendLayout()
        CType(Me.scrollImage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lineFrame0.SuspendLayout()
        CType(Me.scrollImage0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PageTimeLineFrame.SuspendLayout()
        CType(Me.pageSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PageEditFrame.SuspendLayout()
        Me.LineTimeLineFrame.SuspendLayout()
        CType(Me.stepSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LineEditFrame.SuspendLayout()
        CType(Me.ClearPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AccessibleDescription = Nothing
        Me.MenuStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.BackgroundImage = Nothing
        Me.MenuStrip1.Font = Nothing
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.ツールToolStripMenuItem, Me.書出しOToolStripMenuItem, Me.ヘルプHToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.AccessibleDescription = Nothing
        Me.ファイルFToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ファイルFToolStripMenuItem, "ファイルFToolStripMenuItem")
        Me.ファイルFToolStripMenuItem.BackgroundImage = Nothing
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新規作成NToolStripMenuItem, Me.開くOToolStripMenuItem, Me.閉じるCToolStripMenuItem, Me.上書き保存SToolStripMenuItem, Me.名前を付けて保存AToolStripMenuItem})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '新規作成NToolStripMenuItem
        '
        Me.新規作成NToolStripMenuItem.AccessibleDescription = Nothing
        Me.新規作成NToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.新規作成NToolStripMenuItem, "新規作成NToolStripMenuItem")
        Me.新規作成NToolStripMenuItem.BackgroundImage = Nothing
        Me.新規作成NToolStripMenuItem.Name = "新規作成NToolStripMenuItem"
        Me.新規作成NToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '開くOToolStripMenuItem
        '
        Me.開くOToolStripMenuItem.AccessibleDescription = Nothing
        Me.開くOToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.開くOToolStripMenuItem, "開くOToolStripMenuItem")
        Me.開くOToolStripMenuItem.BackgroundImage = Nothing
        Me.開くOToolStripMenuItem.Name = "開くOToolStripMenuItem"
        Me.開くOToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '閉じるCToolStripMenuItem
        '
        Me.閉じるCToolStripMenuItem.AccessibleDescription = Nothing
        Me.閉じるCToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.閉じるCToolStripMenuItem, "閉じるCToolStripMenuItem")
        Me.閉じるCToolStripMenuItem.BackgroundImage = Nothing
        Me.閉じるCToolStripMenuItem.Name = "閉じるCToolStripMenuItem"
        Me.閉じるCToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '上書き保存SToolStripMenuItem
        '
        Me.上書き保存SToolStripMenuItem.AccessibleDescription = Nothing
        Me.上書き保存SToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.上書き保存SToolStripMenuItem, "上書き保存SToolStripMenuItem")
        Me.上書き保存SToolStripMenuItem.BackgroundImage = Nothing
        Me.上書き保存SToolStripMenuItem.Name = "上書き保存SToolStripMenuItem"
        Me.上書き保存SToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '名前を付けて保存AToolStripMenuItem
        '
        Me.名前を付けて保存AToolStripMenuItem.AccessibleDescription = Nothing
        Me.名前を付けて保存AToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.名前を付けて保存AToolStripMenuItem, "名前を付けて保存AToolStripMenuItem")
        Me.名前を付けて保存AToolStripMenuItem.BackgroundImage = Nothing
        Me.名前を付けて保存AToolStripMenuItem.Name = "名前を付けて保存AToolStripMenuItem"
        Me.名前を付けて保存AToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ツールToolStripMenuItem
        '
        Me.ツールToolStripMenuItem.AccessibleDescription = Nothing
        Me.ツールToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ツールToolStripMenuItem, "ツールToolStripMenuItem")
        Me.ツールToolStripMenuItem.BackgroundImage = Nothing
        Me.ツールToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.画像ファイルの管理BToolStripMenuItem, Me.通信設定CToolStripMenuItem, Me.パネル設定CToolStripMenuItem, Me.書出しモード設定MToolStripMenuItem, Me.初期インポートIToolStripMenuItem, Me.ページアクションのインポートPToolStripMenuItem, Me.ラインアクションのインポートLToolStripMenuItem, Me.NewMessageChimeToolStripMenuItem, Me.言語選択MToolStripMenuItem})
        Me.ツールToolStripMenuItem.Name = "ツールToolStripMenuItem"
        Me.ツールToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '画像ファイルの管理BToolStripMenuItem
        '
        Me.画像ファイルの管理BToolStripMenuItem.AccessibleDescription = Nothing
        Me.画像ファイルの管理BToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.画像ファイルの管理BToolStripMenuItem, "画像ファイルの管理BToolStripMenuItem")
        Me.画像ファイルの管理BToolStripMenuItem.BackgroundImage = Nothing
        Me.画像ファイルの管理BToolStripMenuItem.Name = "画像ファイルの管理BToolStripMenuItem"
        Me.画像ファイルの管理BToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '通信設定CToolStripMenuItem
        '
        Me.通信設定CToolStripMenuItem.AccessibleDescription = Nothing
        Me.通信設定CToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.通信設定CToolStripMenuItem, "通信設定CToolStripMenuItem")
        Me.通信設定CToolStripMenuItem.BackgroundImage = Nothing
        Me.通信設定CToolStripMenuItem.Name = "通信設定CToolStripMenuItem"
        Me.通信設定CToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'パネル設定CToolStripMenuItem
        '
        Me.パネル設定CToolStripMenuItem.AccessibleDescription = Nothing
        Me.パネル設定CToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.パネル設定CToolStripMenuItem, "パネル設定CToolStripMenuItem")
        Me.パネル設定CToolStripMenuItem.BackgroundImage = Nothing
        Me.パネル設定CToolStripMenuItem.Name = "パネル設定CToolStripMenuItem"
        Me.パネル設定CToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '書出しモード設定MToolStripMenuItem
        '
        Me.書出しモード設定MToolStripMenuItem.AccessibleDescription = Nothing
        Me.書出しモード設定MToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.書出しモード設定MToolStripMenuItem, "書出しモード設定MToolStripMenuItem")
        Me.書出しモード設定MToolStripMenuItem.BackgroundImage = Nothing
        Me.書出しモード設定MToolStripMenuItem.Name = "書出しモード設定MToolStripMenuItem"
        Me.書出しモード設定MToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '初期インポートIToolStripMenuItem
        '
        Me.初期インポートIToolStripMenuItem.AccessibleDescription = Nothing
        Me.初期インポートIToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.初期インポートIToolStripMenuItem, "初期インポートIToolStripMenuItem")
        Me.初期インポートIToolStripMenuItem.BackgroundImage = Nothing
        Me.初期インポートIToolStripMenuItem.Name = "初期インポートIToolStripMenuItem"
        Me.初期インポートIToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ページアクションのインポートPToolStripMenuItem
        '
        Me.ページアクションのインポートPToolStripMenuItem.AccessibleDescription = Nothing
        Me.ページアクションのインポートPToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ページアクションのインポートPToolStripMenuItem, "ページアクションのインポートPToolStripMenuItem")
        Me.ページアクションのインポートPToolStripMenuItem.BackgroundImage = Nothing
        Me.ページアクションのインポートPToolStripMenuItem.Name = "ページアクションのインポートPToolStripMenuItem"
        Me.ページアクションのインポートPToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ラインアクションのインポートLToolStripMenuItem
        '
        Me.ラインアクションのインポートLToolStripMenuItem.AccessibleDescription = Nothing
        Me.ラインアクションのインポートLToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ラインアクションのインポートLToolStripMenuItem, "ラインアクションのインポートLToolStripMenuItem")
        Me.ラインアクションのインポートLToolStripMenuItem.BackgroundImage = Nothing
        Me.ラインアクションのインポートLToolStripMenuItem.Name = "ラインアクションのインポートLToolStripMenuItem"
        Me.ラインアクションのインポートLToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'NewMessageChimeToolStripMenuItem
        '
        Me.NewMessageChimeToolStripMenuItem.AccessibleDescription = Nothing
        Me.NewMessageChimeToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.NewMessageChimeToolStripMenuItem, "NewMessageChimeToolStripMenuItem")
        Me.NewMessageChimeToolStripMenuItem.BackgroundImage = Nothing
        Me.NewMessageChimeToolStripMenuItem.Name = "NewMessageChimeToolStripMenuItem"
        Me.NewMessageChimeToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '言語選択MToolStripMenuItem
        '
        Me.言語選択MToolStripMenuItem.AccessibleDescription = Nothing
        Me.言語選択MToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.言語選択MToolStripMenuItem, "言語選択MToolStripMenuItem")
        Me.言語選択MToolStripMenuItem.BackgroundImage = Nothing
        Me.言語選択MToolStripMenuItem.Name = "言語選択MToolStripMenuItem"
        Me.言語選択MToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '書出しOToolStripMenuItem
        '
        Me.書出しOToolStripMenuItem.AccessibleDescription = Nothing
        Me.書出しOToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.書出しOToolStripMenuItem, "書出しOToolStripMenuItem")
        Me.書出しOToolStripMenuItem.BackgroundImage = Nothing
        Me.書出しOToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.USBメモリーへの書出しUToolStripMenuItem, Me.表示パネルへの通信登録PToolStripMenuItem, Me.PCからの通信制御PToolStripMenuItem})
        Me.書出しOToolStripMenuItem.Name = "書出しOToolStripMenuItem"
        Me.書出しOToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'USBメモリーへの書出しUToolStripMenuItem
        '
        Me.USBメモリーへの書出しUToolStripMenuItem.AccessibleDescription = Nothing
        Me.USBメモリーへの書出しUToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.USBメモリーへの書出しUToolStripMenuItem, "USBメモリーへの書出しUToolStripMenuItem")
        Me.USBメモリーへの書出しUToolStripMenuItem.BackgroundImage = Nothing
        Me.USBメモリーへの書出しUToolStripMenuItem.Name = "USBメモリーへの書出しUToolStripMenuItem"
        Me.USBメモリーへの書出しUToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '表示パネルへの通信登録PToolStripMenuItem
        '
        Me.表示パネルへの通信登録PToolStripMenuItem.AccessibleDescription = Nothing
        Me.表示パネルへの通信登録PToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.表示パネルへの通信登録PToolStripMenuItem, "表示パネルへの通信登録PToolStripMenuItem")
        Me.表示パネルへの通信登録PToolStripMenuItem.BackgroundImage = Nothing
        Me.表示パネルへの通信登録PToolStripMenuItem.Name = "表示パネルへの通信登録PToolStripMenuItem"
        Me.表示パネルへの通信登録PToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'PCからの通信制御PToolStripMenuItem
        '
        Me.PCからの通信制御PToolStripMenuItem.AccessibleDescription = Nothing
        Me.PCからの通信制御PToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.PCからの通信制御PToolStripMenuItem, "PCからの通信制御PToolStripMenuItem")
        Me.PCからの通信制御PToolStripMenuItem.BackgroundImage = Nothing
        Me.PCからの通信制御PToolStripMenuItem.Name = "PCからの通信制御PToolStripMenuItem"
        Me.PCからの通信制御PToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.AccessibleDescription = Nothing
        Me.ヘルプHToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ヘルプHToolStripMenuItem, "ヘルプHToolStripMenuItem")
        Me.ヘルプHToolStripMenuItem.BackgroundImage = Nothing
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.バージョン情報VToolStripMenuItem, Me.開発用ログLToolStripMenuItem, Me.デバッグ用情報ToolStripMenuItem})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'バージョン情報VToolStripMenuItem
        '
        Me.バージョン情報VToolStripMenuItem.AccessibleDescription = Nothing
        Me.バージョン情報VToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.バージョン情報VToolStripMenuItem, "バージョン情報VToolStripMenuItem")
        Me.バージョン情報VToolStripMenuItem.BackgroundImage = Nothing
        Me.バージョン情報VToolStripMenuItem.Name = "バージョン情報VToolStripMenuItem"
        Me.バージョン情報VToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        '開発用ログLToolStripMenuItem
        '
        Me.開発用ログLToolStripMenuItem.AccessibleDescription = Nothing
        Me.開発用ログLToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.開発用ログLToolStripMenuItem, "開発用ログLToolStripMenuItem")
        Me.開発用ログLToolStripMenuItem.BackgroundImage = Nothing
        Me.開発用ログLToolStripMenuItem.Name = "開発用ログLToolStripMenuItem"
        Me.開発用ログLToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'デバッグ用情報ToolStripMenuItem
        '
        Me.デバッグ用情報ToolStripMenuItem.AccessibleDescription = Nothing
        Me.デバッグ用情報ToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.デバッグ用情報ToolStripMenuItem, "デバッグ用情報ToolStripMenuItem")
        Me.デバッグ用情報ToolStripMenuItem.BackgroundImage = Nothing
        Me.デバッグ用情報ToolStripMenuItem.Name = "デバッグ用情報ToolStripMenuItem"
        Me.デバッグ用情報ToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'panelFrame
        '
        Me.panelFrame.AccessibleDescription = Nothing
        Me.panelFrame.AccessibleName = Nothing
        resources.ApplyResources(Me.panelFrame, "panelFrame")
        Me.panelFrame.BackgroundImage = Nothing
        Me.panelFrame.Controls.Add(Me.lineFrame7)
        Me.panelFrame.Controls.Add(Me.lineFrame6)
        Me.panelFrame.Controls.Add(Me.lineFrame5)
        Me.panelFrame.Controls.Add(Me.lineFrame4)
        Me.panelFrame.Controls.Add(Me.lineFrame3)
        Me.panelFrame.Controls.Add(Me.lineFrame2)
        Me.panelFrame.Controls.Add(Me.lineFrame1)
        Me.panelFrame.Controls.Add(Me.lineFrame0)
        Me.panelFrame.Font = Nothing
        Me.panelFrame.Name = "panelFrame"
        Me.panelFrame.TabStop = False
        '
        'lineFrame7
        '
        Me.lineFrame7.AccessibleDescription = Nothing
        Me.lineFrame7.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame7, "lineFrame7")
        Me.lineFrame7.BackgroundImage = Nothing
        Me.lineFrame7.Controls.Add(Me.scrollImage7)
        Me.lineFrame7.Font = Nothing
        Me.lineFrame7.Name = "lineFrame7"
        Me.lineFrame7.TabStop = False
        Me.lineFrame7.Tag = "7"
        '
        'scrollImage7
        '
        Me.scrollImage7.AccessibleDescription = Nothing
        Me.scrollImage7.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage7, "scrollImage7")
        Me.scrollImage7.BackgroundImage = Nothing
        Me.scrollImage7.Font = Nothing
        Me.scrollImage7.ImageLocation = Nothing
        Me.scrollImage7.Name = "scrollImage7"
        Me.scrollImage7.TabStop = False
        Me.scrollImage7.Tag = "0"
        '
        'lineFrame6
        '
        Me.lineFrame6.AccessibleDescription = Nothing
        Me.lineFrame6.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame6, "lineFrame6")
        Me.lineFrame6.BackgroundImage = Nothing
        Me.lineFrame6.Controls.Add(Me.scrollImage)
        Me.lineFrame6.Font = Nothing
        Me.lineFrame6.Name = "lineFrame6"
        Me.lineFrame6.TabStop = False
        Me.lineFrame6.Tag = "6"
        '
        'scrollImage
        '
        Me.scrollImage.AccessibleDescription = Nothing
        Me.scrollImage.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage, "scrollImage")
        Me.scrollImage.BackgroundImage = Nothing
        Me.scrollImage.Font = Nothing
        Me.scrollImage.ImageLocation = Nothing
        Me.scrollImage.Name = "scrollImage"
        Me.scrollImage.TabStop = False
        Me.scrollImage.Tag = "6"
        '
        'lineFrame5
        '
        Me.lineFrame5.AccessibleDescription = Nothing
        Me.lineFrame5.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame5, "lineFrame5")
        Me.lineFrame5.BackgroundImage = Nothing
        Me.lineFrame5.Controls.Add(Me.scrollImage5)
        Me.lineFrame5.Font = Nothing
        Me.lineFrame5.Name = "lineFrame5"
        Me.lineFrame5.TabStop = False
        Me.lineFrame5.Tag = "5"
        '
        'scrollImage5
        '
        Me.scrollImage5.AccessibleDescription = Nothing
        Me.scrollImage5.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage5, "scrollImage5")
        Me.scrollImage5.BackgroundImage = Nothing
        Me.scrollImage5.Font = Nothing
        Me.scrollImage5.ImageLocation = Nothing
        Me.scrollImage5.Name = "scrollImage5"
        Me.scrollImage5.TabStop = False
        Me.scrollImage5.Tag = "5"
        '
        'lineFrame4
        '
        Me.lineFrame4.AccessibleDescription = Nothing
        Me.lineFrame4.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame4, "lineFrame4")
        Me.lineFrame4.BackgroundImage = Nothing
        Me.lineFrame4.Controls.Add(Me.scrollImage4)
        Me.lineFrame4.Font = Nothing
        Me.lineFrame4.Name = "lineFrame4"
        Me.lineFrame4.TabStop = False
        Me.lineFrame4.Tag = "4"
        '
        'scrollImage4
        '
        Me.scrollImage4.AccessibleDescription = Nothing
        Me.scrollImage4.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage4, "scrollImage4")
        Me.scrollImage4.BackgroundImage = Nothing
        Me.scrollImage4.Font = Nothing
        Me.scrollImage4.ImageLocation = Nothing
        Me.scrollImage4.Name = "scrollImage4"
        Me.scrollImage4.TabStop = False
        Me.scrollImage4.Tag = "4"
        '
        'lineFrame3
        '
        Me.lineFrame3.AccessibleDescription = Nothing
        Me.lineFrame3.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame3, "lineFrame3")
        Me.lineFrame3.BackgroundImage = Nothing
        Me.lineFrame3.Controls.Add(Me.scrollImage3)
        Me.lineFrame3.Font = Nothing
        Me.lineFrame3.Name = "lineFrame3"
        Me.lineFrame3.TabStop = False
        Me.lineFrame3.Tag = "3"
        '
        'scrollImage3
        '
        Me.scrollImage3.AccessibleDescription = Nothing
        Me.scrollImage3.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage3, "scrollImage3")
        Me.scrollImage3.BackgroundImage = Nothing
        Me.scrollImage3.Font = Nothing
        Me.scrollImage3.ImageLocation = Nothing
        Me.scrollImage3.Name = "scrollImage3"
        Me.scrollImage3.TabStop = False
        Me.scrollImage3.Tag = "3"
        '
        'lineFrame2
        '
        Me.lineFrame2.AccessibleDescription = Nothing
        Me.lineFrame2.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame2, "lineFrame2")
        Me.lineFrame2.BackgroundImage = Nothing
        Me.lineFrame2.Controls.Add(Me.scrollImage2)
        Me.lineFrame2.Font = Nothing
        Me.lineFrame2.Name = "lineFrame2"
        Me.lineFrame2.TabStop = False
        Me.lineFrame2.Tag = "2"
        '
        'scrollImage2
        '
        Me.scrollImage2.AccessibleDescription = Nothing
        Me.scrollImage2.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage2, "scrollImage2")
        Me.scrollImage2.BackgroundImage = Nothing
        Me.scrollImage2.Font = Nothing
        Me.scrollImage2.ImageLocation = Nothing
        Me.scrollImage2.Name = "scrollImage2"
        Me.scrollImage2.TabStop = False
        Me.scrollImage2.Tag = "2"
        '
        'lineFrame1
        '
        Me.lineFrame1.AccessibleDescription = Nothing
        Me.lineFrame1.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame1, "lineFrame1")
        Me.lineFrame1.BackgroundImage = Nothing
        Me.lineFrame1.Controls.Add(Me.scrollImage1)
        Me.lineFrame1.Font = Nothing
        Me.lineFrame1.Name = "lineFrame1"
        Me.lineFrame1.TabStop = False
        Me.lineFrame1.Tag = "1"
        '
        'scrollImage1
        '
        Me.scrollImage1.AccessibleDescription = Nothing
        Me.scrollImage1.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage1, "scrollImage1")
        Me.scrollImage1.BackgroundImage = Nothing
        Me.scrollImage1.Font = Nothing
        Me.scrollImage1.ImageLocation = Nothing
        Me.scrollImage1.Name = "scrollImage1"
        Me.scrollImage1.TabStop = False
        Me.scrollImage1.Tag = "1"
        '
        'lineFrame0
        '
        Me.lineFrame0.AccessibleDescription = Nothing
        Me.lineFrame0.AccessibleName = Nothing
        resources.ApplyResources(Me.lineFrame0, "lineFrame0")
        Me.lineFrame0.BackgroundImage = Nothing
        Me.lineFrame0.Controls.Add(Me.scrollImage0)
        Me.lineFrame0.Font = Nothing
        Me.lineFrame0.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lineFrame0.Name = "lineFrame0"
        Me.lineFrame0.TabStop = False
        Me.lineFrame0.Tag = "0"
        '
        'scrollImage0
        '
        Me.scrollImage0.AccessibleDescription = Nothing
        Me.scrollImage0.AccessibleName = Nothing
        resources.ApplyResources(Me.scrollImage0, "scrollImage0")
        Me.scrollImage0.BackgroundImage = Nothing
        Me.scrollImage0.Font = Nothing
        Me.scrollImage0.ImageLocation = Nothing
        Me.scrollImage0.Name = "scrollImage0"
        Me.scrollImage0.TabStop = False
        Me.scrollImage0.Tag = "0"
        '
        'PageTimeLineFrame
        '
        Me.PageTimeLineFrame.AccessibleDescription = Nothing
        Me.PageTimeLineFrame.AccessibleName = Nothing
        resources.ApplyResources(Me.PageTimeLineFrame, "PageTimeLineFrame")
        Me.PageTimeLineFrame.BackgroundImage = Nothing
        Me.PageTimeLineFrame.Controls.Add(Me.pageDecCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.pageIncCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.pageMoverightCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.pageMoveLeftCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.pageRightCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.pageLeftCommand)
        Me.PageTimeLineFrame.Controls.Add(Me.PageLabel)
        Me.PageTimeLineFrame.Controls.Add(Me.pageSlider)
        Me.PageTimeLineFrame.Font = Nothing
        Me.PageTimeLineFrame.Name = "PageTimeLineFrame"
        Me.PageTimeLineFrame.TabStop = False
        '
        'pageDecCommand
        '
        Me.pageDecCommand.AccessibleDescription = Nothing
        Me.pageDecCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageDecCommand, "pageDecCommand")
        Me.pageDecCommand.BackgroundImage = Nothing
        Me.pageDecCommand.Font = Nothing
        Me.pageDecCommand.Name = "pageDecCommand"
        Me.pageDecCommand.UseVisualStyleBackColor = True
        '
        'pageIncCommand
        '
        Me.pageIncCommand.AccessibleDescription = Nothing
        Me.pageIncCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageIncCommand, "pageIncCommand")
        Me.pageIncCommand.BackgroundImage = Nothing
        Me.pageIncCommand.Font = Nothing
        Me.pageIncCommand.Name = "pageIncCommand"
        Me.pageIncCommand.UseVisualStyleBackColor = True
        '
        'pageMoverightCommand
        '
        Me.pageMoverightCommand.AccessibleDescription = Nothing
        Me.pageMoverightCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageMoverightCommand, "pageMoverightCommand")
        Me.pageMoverightCommand.BackgroundImage = Nothing
        Me.pageMoverightCommand.Font = Nothing
        Me.pageMoverightCommand.Name = "pageMoverightCommand"
        Me.pageMoverightCommand.UseVisualStyleBackColor = True
        '
        'pageMoveLeftCommand
        '
        Me.pageMoveLeftCommand.AccessibleDescription = Nothing
        Me.pageMoveLeftCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageMoveLeftCommand, "pageMoveLeftCommand")
        Me.pageMoveLeftCommand.BackgroundImage = Nothing
        Me.pageMoveLeftCommand.Font = Nothing
        Me.pageMoveLeftCommand.Name = "pageMoveLeftCommand"
        Me.pageMoveLeftCommand.UseVisualStyleBackColor = True
        '
        'pageRightCommand
        '
        Me.pageRightCommand.AccessibleDescription = Nothing
        Me.pageRightCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageRightCommand, "pageRightCommand")
        Me.pageRightCommand.BackgroundImage = Nothing
        Me.pageRightCommand.Font = Nothing
        Me.pageRightCommand.Name = "pageRightCommand"
        Me.pageRightCommand.UseVisualStyleBackColor = True
        '
        'pageLeftCommand
        '
        Me.pageLeftCommand.AccessibleDescription = Nothing
        Me.pageLeftCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.pageLeftCommand, "pageLeftCommand")
        Me.pageLeftCommand.BackgroundImage = Nothing
        Me.pageLeftCommand.Font = Nothing
        Me.pageLeftCommand.Name = "pageLeftCommand"
        Me.pageLeftCommand.UseVisualStyleBackColor = True
        '
        'PageLabel
        '
        Me.PageLabel.AccessibleDescription = Nothing
        Me.PageLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.PageLabel, "PageLabel")
        Me.PageLabel.Font = Nothing
        Me.PageLabel.Name = "PageLabel"
        '
        'pageSlider
        '
        Me.pageSlider.AccessibleDescription = Nothing
        Me.pageSlider.AccessibleName = Nothing
        resources.ApplyResources(Me.pageSlider, "pageSlider")
        Me.pageSlider.BackgroundImage = Nothing
        Me.pageSlider.Font = Nothing
        Me.pageSlider.Maximum = 20
        Me.pageSlider.Minimum = 1
        Me.pageSlider.Name = "pageSlider"
        Me.pageSlider.Value = 1
        '
        'PageEditFrame
        '
        Me.PageEditFrame.AccessibleDescription = Nothing
        Me.PageEditFrame.AccessibleName = Nothing
        resources.ApplyResources(Me.PageEditFrame, "PageEditFrame")
        Me.PageEditFrame.BackgroundImage = Nothing
        Me.PageEditFrame.Controls.Add(Me.fontCommand)
        Me.PageEditFrame.Controls.Add(Me.bmpCombo)
        Me.PageEditFrame.Controls.Add(Me.pageActionCombo)
        Me.PageEditFrame.Controls.Add(Me.Label2)
        Me.PageEditFrame.Controls.Add(Me.Label1)
        Me.PageEditFrame.Font = Nothing
        Me.PageEditFrame.Name = "PageEditFrame"
        Me.PageEditFrame.TabStop = False
        '
        'fontCommand
        '
        Me.fontCommand.AccessibleDescription = Nothing
        Me.fontCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.fontCommand, "fontCommand")
        Me.fontCommand.BackgroundImage = Nothing
        Me.fontCommand.Font = Nothing
        Me.fontCommand.Name = "fontCommand"
        Me.fontCommand.UseVisualStyleBackColor = True
        '
        'bmpCombo
        '
        Me.bmpCombo.AccessibleDescription = Nothing
        Me.bmpCombo.AccessibleName = Nothing
        Me.bmpCombo.AllowDrop = True
        resources.ApplyResources(Me.bmpCombo, "bmpCombo")
        Me.bmpCombo.BackgroundImage = Nothing
        Me.bmpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.bmpCombo.FormattingEnabled = True
        Me.bmpCombo.Items.AddRange(New Object() {resources.GetString("bmpCombo.Items"), resources.GetString("bmpCombo.Items1"), resources.GetString("bmpCombo.Items2"), resources.GetString("bmpCombo.Items3"), resources.GetString("bmpCombo.Items4"), resources.GetString("bmpCombo.Items5"), resources.GetString("bmpCombo.Items6"), resources.GetString("bmpCombo.Items7")})
        Me.bmpCombo.Name = "bmpCombo"
        Me.bmpCombo.Sorted = True
        '
        'pageActionCombo
        '
        Me.pageActionCombo.AccessibleDescription = Nothing
        Me.pageActionCombo.AccessibleName = Nothing
        Me.pageActionCombo.AllowDrop = True
        resources.ApplyResources(Me.pageActionCombo, "pageActionCombo")
        Me.pageActionCombo.BackgroundImage = Nothing
        Me.pageActionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pageActionCombo.FormattingEnabled = True
        Me.pageActionCombo.Name = "pageActionCombo"
        Me.pageActionCombo.Sorted = True
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'LineTimeLineFrame
        '
        Me.LineTimeLineFrame.AccessibleDescription = Nothing
        Me.LineTimeLineFrame.AccessibleName = Nothing
        resources.ApplyResources(Me.LineTimeLineFrame, "LineTimeLineFrame")
        Me.LineTimeLineFrame.BackgroundImage = Nothing
        Me.LineTimeLineFrame.Controls.Add(Me.stepDecCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepIncCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepMoveRightCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepMoveLeftCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepRightCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepLeftCommand)
        Me.LineTimeLineFrame.Controls.Add(Me.stepLabel)
        Me.LineTimeLineFrame.Controls.Add(Me.stepSlider)
        Me.LineTimeLineFrame.Font = Nothing
        Me.LineTimeLineFrame.Name = "LineTimeLineFrame"
        Me.LineTimeLineFrame.TabStop = False
        '
        'stepDecCommand
        '
        Me.stepDecCommand.AccessibleDescription = Nothing
        Me.stepDecCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepDecCommand, "stepDecCommand")
        Me.stepDecCommand.BackgroundImage = Nothing
        Me.stepDecCommand.Font = Nothing
        Me.stepDecCommand.Name = "stepDecCommand"
        Me.stepDecCommand.UseVisualStyleBackColor = True
        '
        'stepIncCommand
        '
        Me.stepIncCommand.AccessibleDescription = Nothing
        Me.stepIncCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepIncCommand, "stepIncCommand")
        Me.stepIncCommand.BackgroundImage = Nothing
        Me.stepIncCommand.Font = Nothing
        Me.stepIncCommand.Name = "stepIncCommand"
        Me.stepIncCommand.UseVisualStyleBackColor = True
        '
        'stepMoveRightCommand
        '
        Me.stepMoveRightCommand.AccessibleDescription = Nothing
        Me.stepMoveRightCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepMoveRightCommand, "stepMoveRightCommand")
        Me.stepMoveRightCommand.BackgroundImage = Nothing
        Me.stepMoveRightCommand.Font = Nothing
        Me.stepMoveRightCommand.Name = "stepMoveRightCommand"
        Me.stepMoveRightCommand.UseVisualStyleBackColor = True
        '
        'stepMoveLeftCommand
        '
        Me.stepMoveLeftCommand.AccessibleDescription = Nothing
        Me.stepMoveLeftCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepMoveLeftCommand, "stepMoveLeftCommand")
        Me.stepMoveLeftCommand.BackgroundImage = Nothing
        Me.stepMoveLeftCommand.Font = Nothing
        Me.stepMoveLeftCommand.Name = "stepMoveLeftCommand"
        Me.stepMoveLeftCommand.UseVisualStyleBackColor = True
        '
        'stepRightCommand
        '
        Me.stepRightCommand.AccessibleDescription = Nothing
        Me.stepRightCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepRightCommand, "stepRightCommand")
        Me.stepRightCommand.BackgroundImage = Nothing
        Me.stepRightCommand.Font = Nothing
        Me.stepRightCommand.Name = "stepRightCommand"
        Me.stepRightCommand.UseVisualStyleBackColor = True
        '
        'stepLeftCommand
        '
        Me.stepLeftCommand.AccessibleDescription = Nothing
        Me.stepLeftCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.stepLeftCommand, "stepLeftCommand")
        Me.stepLeftCommand.BackgroundImage = Nothing
        Me.stepLeftCommand.Font = Nothing
        Me.stepLeftCommand.Name = "stepLeftCommand"
        Me.stepLeftCommand.UseVisualStyleBackColor = True
        '
        'stepLabel
        '
        Me.stepLabel.AccessibleDescription = Nothing
        Me.stepLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.stepLabel, "stepLabel")
        Me.stepLabel.Font = Nothing
        Me.stepLabel.Name = "stepLabel"
        '
        'stepSlider
        '
        Me.stepSlider.AccessibleDescription = Nothing
        Me.stepSlider.AccessibleName = Nothing
        resources.ApplyResources(Me.stepSlider, "stepSlider")
        Me.stepSlider.BackgroundImage = Nothing
        Me.stepSlider.Font = Nothing
        Me.stepSlider.Maximum = 20
        Me.stepSlider.Minimum = 1
        Me.stepSlider.Name = "stepSlider"
        Me.stepSlider.Value = 1
        '
        'LineEditFrame
        '
        Me.LineEditFrame.AccessibleDescription = Nothing
        Me.LineEditFrame.AccessibleName = Nothing
        resources.ApplyResources(Me.LineEditFrame, "LineEditFrame")
        Me.LineEditFrame.BackgroundImage = Nothing
        Me.LineEditFrame.Controls.Add(Me.lFontCommand)
        Me.LineEditFrame.Controls.Add(Me.lBmpCombo)
        Me.LineEditFrame.Controls.Add(Me.lineActionCombo)
        Me.LineEditFrame.Controls.Add(Me.Label3)
        Me.LineEditFrame.Controls.Add(Me.Label4)
        Me.LineEditFrame.Font = Nothing
        Me.LineEditFrame.Name = "LineEditFrame"
        Me.LineEditFrame.TabStop = False
        '
        'lFontCommand
        '
        Me.lFontCommand.AccessibleDescription = Nothing
        Me.lFontCommand.AccessibleName = Nothing
        resources.ApplyResources(Me.lFontCommand, "lFontCommand")
        Me.lFontCommand.BackgroundImage = Nothing
        Me.lFontCommand.Font = Nothing
        Me.lFontCommand.Name = "lFontCommand"
        Me.lFontCommand.UseVisualStyleBackColor = True
        '
        'lBmpCombo
        '
        Me.lBmpCombo.AccessibleDescription = Nothing
        Me.lBmpCombo.AccessibleName = Nothing
        Me.lBmpCombo.AllowDrop = True
        resources.ApplyResources(Me.lBmpCombo, "lBmpCombo")
        Me.lBmpCombo.BackgroundImage = Nothing
        Me.lBmpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lBmpCombo.Font = Nothing
        Me.lBmpCombo.FormattingEnabled = True
        Me.lBmpCombo.Items.AddRange(New Object() {resources.GetString("lBmpCombo.Items"), resources.GetString("lBmpCombo.Items1"), resources.GetString("lBmpCombo.Items2"), resources.GetString("lBmpCombo.Items3"), resources.GetString("lBmpCombo.Items4"), resources.GetString("lBmpCombo.Items5"), resources.GetString("lBmpCombo.Items6"), resources.GetString("lBmpCombo.Items7")})
        Me.lBmpCombo.Name = "lBmpCombo"
        Me.lBmpCombo.Sorted = True
        '
        'lineActionCombo
        '
        Me.lineActionCombo.AccessibleDescription = Nothing
        Me.lineActionCombo.AccessibleName = Nothing
        Me.lineActionCombo.AllowDrop = True
        resources.ApplyResources(Me.lineActionCombo, "lineActionCombo")
        Me.lineActionCombo.BackgroundImage = Nothing
        Me.lineActionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lineActionCombo.Font = Nothing
        Me.lineActionCombo.FormattingEnabled = True
        Me.lineActionCombo.Name = "lineActionCombo"
        Me.lineActionCombo.Sorted = True
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'ClearPictureBox
        '
        Me.ClearPictureBox.AccessibleDescription = Nothing
        Me.ClearPictureBox.AccessibleName = Nothing
        resources.ApplyResources(Me.ClearPictureBox, "ClearPictureBox")
        Me.ClearPictureBox.BackgroundImage = Nothing
        Me.ClearPictureBox.Font = Nothing
        Me.ClearPictureBox.Image = My.Resources.Resources.clear
        Me.ClearPictureBox.ImageLocation = Nothing
        Me.ClearPictureBox.Name = "ClearPictureBox"
        Me.ClearPictureBox.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleDescription = Nothing
        Me.PictureBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BackgroundImage = Nothing
        Me.PictureBox1.Font = Nothing
        Me.PictureBox1.ImageLocation = Nothing
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'StatusStrip
        '
        Me.StatusStrip.AccessibleDescription = Nothing
        Me.StatusStrip.AccessibleName = Nothing
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.BackgroundImage = Nothing
        Me.StatusStrip.Font = Nothing
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusmes})
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.SizingGrip = False
        '
        'Statusmes
        '
        Me.Statusmes.AccessibleDescription = Nothing
        Me.Statusmes.AccessibleName = Nothing
        resources.ApplyResources(Me.Statusmes, "Statusmes")
        Me.Statusmes.BackgroundImage = Nothing
        Me.Statusmes.Name = "Statusmes"
        '
        'mesTextBox
        '
        Me.mesTextBox.AccessibleDescription = Nothing
        Me.mesTextBox.AccessibleName = Nothing
        resources.ApplyResources(Me.mesTextBox, "mesTextBox")
        Me.mesTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.mesTextBox.BackgroundImage = Nothing
        Me.mesTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mesTextBox.ForeColor = System.Drawing.Color.Lime
        Me.mesTextBox.Name = "mesTextBox"
        Me.mesTextBox.Tag = "0"
        '
        'TextBox1
        '
        Me.TextBox1.AccessibleDescription = Nothing
        Me.TextBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.BackgroundImage = Nothing
        Me.TextBox1.Font = Nothing
        Me.TextBox1.Name = "TextBox1"
        '
        'DummyButton
        '
        Me.DummyButton.AccessibleDescription = Nothing
        Me.DummyButton.AccessibleName = Nothing
        resources.ApplyResources(Me.DummyButton, "DummyButton")
        Me.DummyButton.BackgroundImage = Nothing
        Me.DummyButton.Font = Nothing
        Me.DummyButton.Name = "DummyButton"
        Me.DummyButton.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.DummyButton)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.mesTextBox)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ClearPictureBox)
        Me.Controls.Add(Me.panelFrame)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PageTimeLineFrame)
        Me.Controls.Add(Me.PageEditFrame)
        Me.Controls.Add(Me.LineTimeLineFrame)
        Me.Controls.Add(Me.LineEditFrame)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = Nothing
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.panelFrame.ResumeLayout(False)
        Me.lineFrame7.ResumeLayout(False)
        CType(Me.scrollImage7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame6.ResumeLayout(False)
        CType(Me.scrollImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame5.ResumeLayout(False)
        CType(Me.scrollImage5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame4.ResumeLayout(False)
        CType(Me.scrollImage4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame3.ResumeLayout(False)
        CType(Me.scrollImage3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame2.ResumeLayout(False)
        CType(Me.scrollImage2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame1.ResumeLayout(False)
        CType(Me.scrollImage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lineFrame0.ResumeLayout(False)
        CType(Me.scrollImage0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PageTimeLineFrame.ResumeLayout(False)
        Me.PageTimeLineFrame.PerformLayout()
        CType(Me.pageSlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PageEditFrame.ResumeLayout(False)
        Me.PageEditFrame.PerformLayout()
        Me.LineTimeLineFrame.ResumeLayout(False)
        Me.LineTimeLineFrame.PerformLayout()
        CType(Me.stepSlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LineEditFrame.ResumeLayout(False)
        Me.LineEditFrame.PerformLayout()
        CType(Me.ClearPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
