Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ツールToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新規作成NToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 開くOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 閉じるCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上書き保存SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名前を付けて保存AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 書出しOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents パネル設定CToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ページアクションのインポートPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ラインアクションのインポートLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 画像ファイルの管理BToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 通信設定CToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents USBメモリーへの書出しUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PCからの通信制御PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョン情報VToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 開発用ログLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panelFrame As System.Windows.Forms.GroupBox
    Friend WithEvents lineFrame0 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage0 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame2 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage2 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame1 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage1 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame7 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage7 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame6 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame5 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage5 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame4 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage4 As System.Windows.Forms.PictureBox
    Friend WithEvents lineFrame3 As System.Windows.Forms.GroupBox
    Friend WithEvents scrollImage3 As System.Windows.Forms.PictureBox
    Friend WithEvents PageTimeLineFrame As System.Windows.Forms.GroupBox
    Friend WithEvents pageSlider As System.Windows.Forms.TrackBar
    Friend WithEvents PageEditFrame As System.Windows.Forms.GroupBox
    Friend WithEvents PageLabel As System.Windows.Forms.Label
    Friend WithEvents pageRightCommand As System.Windows.Forms.Button
    Friend WithEvents pageLeftCommand As System.Windows.Forms.Button
    Friend WithEvents pageDecCommand As System.Windows.Forms.Button
    Friend WithEvents pageIncCommand As System.Windows.Forms.Button
    Friend WithEvents pageMoverightCommand As System.Windows.Forms.Button

End Class
