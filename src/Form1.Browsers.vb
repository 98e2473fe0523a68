' Holds eight event-wired ExWebBrowser fields and a constructor that sets the UI culture from the
' Culture setting, keeping the application's own culture when that setting is "System".
Imports System.Media


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "フィールド"

#End Region

    Private WithEvents mesBrowser0 As New ExWebBrowser()
    Private WithEvents mesBrowser1 As New ExWebBrowser()
    Private WithEvents mesBrowser2 As New ExWebBrowser()
    Private WithEvents mesBrowser3 As New ExWebBrowser()
    Private WithEvents mesBrowser4 As New ExWebBrowser()
    Private WithEvents mesBrowser5 As New ExWebBrowser()
    Private WithEvents mesBrowser6 As New ExWebBrowser()
    Private WithEvents mesBrowser7 As New ExWebBrowser()

    Public Sub New()
        Dim ci = My.Application.Culture.Name
        If My.Settings.Culture = "System" Then
            ci = My.Application.Culture.Name
        Else
            ci = My.Settings.Culture
        End If
        ' Switching here, before InitializeComponent, means the designer-built controls are
        ' created under the chosen UI culture.
        My.Application.ChangeUICulture(ci)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
End Class
