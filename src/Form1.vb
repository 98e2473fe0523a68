' Declares the form's buttons, combo boxes, labels, slider, status strip and menu items as
' WithEvents fields, and releases the designer's component container when the form is disposed.
' None of these fields is assigned here, so each stays Nothing until a control is created and
' stored in it.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form1 はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's own disposal still runs even if disposing the
        ' component container throws.
        Try
            ' Only an explicit Dispose call releases the container, not finalization. The Nothing
            ' check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any handler bound to them by a Handles clause is
    ''' detached from the old control and attached to the new one each time the field is reassigned.
    ''' </summary>
    Friend WithEvents pageMoveLeftCommand As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fontCommand As System.Windows.Forms.Button
    Friend WithEvents bmpCombo As System.Windows.Forms.ComboBox
    Friend WithEvents pageActionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LineTimeLineFrame As System.Windows.Forms.GroupBox
    Friend WithEvents stepDecCommand As System.Windows.Forms.Button
    Friend WithEvents stepIncCommand As System.Windows.Forms.Button
    Friend WithEvents stepMoveRightCommand As System.Windows.Forms.Button
    Friend WithEvents stepMoveLeftCommand As System.Windows.Forms.Button
    Friend WithEvents stepRightCommand As System.Windows.Forms.Button
    Friend WithEvents stepLeftCommand As System.Windows.Forms.Button
    Friend WithEvents stepLabel As System.Windows.Forms.Label
    Friend WithEvents stepSlider As System.Windows.Forms.TrackBar
    Friend WithEvents LineEditFrame As System.Windows.Forms.GroupBox
    Friend WithEvents lFontCommand As System.Windows.Forms.Button
    Friend WithEvents lBmpCombo As System.Windows.Forms.ComboBox
    Friend WithEvents lineActionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ClearPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusmes As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mesTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Visual Basic allows Japanese characters in identifiers, so these menu item names are used
    ''' exactly as written.
    ''' </summary>
    Friend WithEvents デバッグ用情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 書出しモード設定MToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 表示パネルへの通信登録PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 言語選択MToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 初期インポートIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DummyButton As System.Windows.Forms.Button
    Friend WithEvents NewMessageChimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A class-level Dim declares a Private field. It is Nothing until assigned, so it must be set
    ''' before any resource lookup goes through it.
    ''' </summary>
    Dim mRm As System.Resources.ResourceManager

End Class
