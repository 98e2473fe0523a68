' Previews each display row (index `dan`) in its own embedded browser, stacked vertically and
' scaled to fit the form. Load sizes and shows the first danNum browsers, gives each a dummy page,
' then calls browserStartSync(-1). browserStart renders the row's message to a PNG through
' drawText or drawBmp, both of which save tmp\browserN.png. It then either sends the browser to a
' DHTML transition page or writes generated HTML that shows that PNG over a background GIF. Rows
' with icfPanel.linef set use their current step message and a .laf action file; other rows use
' the current page's message.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text


Public Class ViewForm

    ''' <summary>
    ''' One browser per row index. Every lookup goes through Me.Controls("mesBrowser" + index), so
    ''' the Name set in Load must match, and each index up to DANMAX in the Load loop needs a
    ''' browser with that name.
    ''' </summary>
    Private WithEvents mesBrowser0 As New ExWebBrowser
    Private WithEvents mesBrowser1 As New ExWebBrowser
    Private WithEvents mesBrowser2 As New ExWebBrowser
    Private WithEvents mesBrowser3 As New ExWebBrowser
    Private WithEvents mesBrowser4 As New ExWebBrowser
    Private WithEvents mesBrowser5 As New ExWebBrowser
    Private WithEvents mesBrowser6 As New ExWebBrowser
    Private WithEvents mesBrowser7 As New ExWebBrowser

    Private Sub ViewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Width is halved before the zoom is computed, so the layout below uses the halved width.
        Me.Width = Me.Width \ 2

        ' 裏面描画しない場合はビジー状態が観測される(ビジー状態のため一端に薄く表示される)
        Me.DoubleBuffered = True
        ' ダミーページをロードさせIE起動時に生じるフリッカー(IE起動時の白枠表示)を抑制
        Me.Controls.Add(Me.mesBrowser0) : Me.mesBrowser0.Name = "mesBrowser0"
        Me.Controls.Add(Me.mesBrowser1) : Me.mesBrowser1.Name = "mesBrowser1"
        Me.Controls.Add(Me.mesBrowser2) : Me.mesBrowser2.Name = "mesBrowser2"
        Me.Controls.Add(Me.mesBrowser3) : Me.mesBrowser3.Name = "mesBrowser3"
        Me.Controls.Add(Me.mesBrowser4) : Me.mesBrowser4.Name = "mesBrowser4"
        Me.Controls.Add(Me.mesBrowser5) : Me.mesBrowser5.Name = "mesBrowser5"
        Me.Controls.Add(Me.mesBrowser6) : Me.mesBrowser6.Name = "mesBrowser6"
        Me.Controls.Add(Me.mesBrowser7) : Me.mesBrowser7.Name = "mesBrowser7"

        Dim rowGap As Double = 0.2    ' 行間隔
        Dim browserZoom As Double
        ' Picks the largest zoom at which the stacked rows fit in both directions. Stack height in
        ' module dots is moduleDotY*danNum plus 20% gaps between rows; with moduleDotY=32 and
        ' danNum=3 that is 96+12.8=108.8. A form height of 544 then gives zoom 5, unless
        ' 5*moduleDotX exceeds the width, in which case Width/moduleDotX is used instead.
        If Me.Height / (GU.moduleDotY * icfPanel.danNum + GU.moduleDotY * rowGap * (icfPanel.danNum - 1)) _
                * GU.moduleDotX > Me.Width Then
            browserZoom = Me.Width / GU.moduleDotX
        Else
            browserZoom = Me.Height / (GU.moduleDotY * icfPanel.danNum + GU.moduleDotY * rowGap * (icfPanel.danNum - 1))
        End If

        Dim da As Integer
        For da = 0 To DANMAX
            If da <= icfPanel.danNum - 1 Then
                ' X centers the row horizontally; Y steps by zoom*moduleDotY*1.2 per row, which
                ' leaves a gap of 0.2 row height between rows.
                Me.Controls("mesBrowser" + da.ToString()).SetBounds( _
                    ((Me.Width - browserZoom * GU.moduleDotX) / 2), _
                    browserZoom * (GU.moduleDotY * (1 + rowGap)) * da, _
                    browserZoom * GU.moduleDotX, _
                    browserZoom * GU.moduleDotY)
                DirectCast(Me.Controls("mesBrowser" + da.ToString()), ExWebBrowser).Navigate(homeDir & "\dummy.htm")
                Me.Controls("mesBrowser" + da.ToString()).Visible = True
            Else : Me.Controls("mesBrowser" + da.ToString()).Visible = False
            End If
        Next da

        ' ブラウザ起動同期
        browserStartSync(-1)
    End Sub

    Private Sub ViewForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Escape is also caught here because focused child controls, such as the browsers, can keep
    ''' KeyDown from reaching the form. Masking with Keys.KeyCode ignores modifiers, so Shift+Escape
    ''' closes the form too.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Escape
                Me.Close()
                Return True
        End Select
        Return MyBase.ProcessDialogKey(keyData)

    End Function
    ''' <summary>
    ''' -1 refreshes every row. A line-mode row refreshes only itself. Any other index refreshes all
    ''' rows not in line mode, because they all draw from the same page, icfPanel.page(editPage).
    ''' </summary>
    Public Sub browserStartSync(ByVal dan As Integer)

        If dan = -1 Then
            Dim da As Integer
            For da = 0 To icfPanel.danNum - 1
                browserStart(da)
            Next da
        ElseIf icfPanel.linef(dan) Then
            browserStart(dan)
        Else
            Dim da As Integer
            For da = 0 To icfPanel.danNum - 1
                If Not icfPanel.linef(da) Then
                    browserStart(da)
                End If
            Next da
        End If

    End Sub

    Public Sub browserStart(ByVal dan As Integer)

        ' The bitmap is scaled to this pixel height, so the browser must already have been sized
        ' in Load.
        Dim browserHeight As Integer = Me.Controls("mesBrowser" + dan.ToString()).Height

        Dim actfilesDir As String
        ' The display type "iPD-011" uses the plain actfiles folder; every other type uses a
        ' folder suffixed with its name.
        If My.Settings.displayType = "iPD-011" Then
            actfilesDir = "./actfiles"
        Else
            actfilesDir = "./actfiles_" & My.Settings.displayType
        End If

        Dim dest As String = ""

        If icfPanel.linef(dan) Then
            ' A bmpFile equal to the "inputtext" resource string marks a text message, which is
            ' rendered from its text and font instead of from a bitmap file.
            If icfPanel.line(dan).stepmessage(editStep(dan)).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                drawText(dan, _
                    icfPanel.line(dan).stepmessage(editStep(dan)).text, _
                    icfPanel.line(dan).stepmessage(editStep(dan)).font, _
                    icfPanel.line(dan).stepmessage(editStep(dan)).fontVertical, _
                    False)
            Else
                ' If the bitmap cannot be loaded or drawn, the step's text is drawn instead, with
                ' vertical text forced off.
                Try
                    drawBmp(dan, imageDir & bmpDir(icfPanel.line(dan).stepmessage(editStep(dan)).bmpFile) & ".bmp", False)
                Catch ex As Exception
                    drawText(dan, _
                        icfPanel.line(dan).stepmessage(editStep(dan)).text, _
                        icfPanel.line(dan).stepmessage(editStep(dan)).font, _
                        False, _
                        False)
                End Try
            End If

            ' Forward slashes are used because this path goes into HTML.
            Dim bg As String = actfilesDir & "/line" & backslashToslash(lafDir(icfPanel.line(dan).stepmessage(editStep(dan)).stepAction)) & ".gif"
            Dim browserImage As String = "./tmp/browser" & dan.ToString() & ".png"

            'transition
            Dim motion As String
            Dim lafStep As String

            Dim lafFile As String = actDir & "\line\" & lafDir(icfPanel.line(dan).stepmessage(editStep(dan)).stepAction) & ".laf"
            ' The .laf file's first line names the motion, sometimes with a numeric variant, and
            ' its second line is the step used for scroll speed.
            Using sr As New StreamReader(lafFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                motion = sr.ReadLine()
                lafStep = sr.ReadLine()
                sr.Close()
            End Using

            'transition時の背景画像のコピー
            System.IO.File.Copy(actDir & "\line" & lafDir(icfPanel.line(dan).stepmessage(editStep(dan)).stepAction) & ".gif", tmpDir & "\bg" & dan.ToString() & ".gif", True)
            ' Matching is case-insensitive. A motion matching no case leaves dest empty, so an
            ' empty document is written at the end.
            Select Case LCase(motion)
                Case "scrollpageaction", "scrollpageactiond", "scrollcolumnaction", "scrollcolumnactiond"
                    dest &= "<HTML><HEAD>"
                    ' The single quotes are written as \' because the whole page is later placed
                    ' inside a single-quoted JavaScript string; the backslash keeps those quotes
                    ' from ending that string.
                    dest &= "<script type=\'text/javascript\' language=\'javascript\'>"
                    dest &= "<!--"
                    ' The page reloads itself every 10000 ms.
                    dest &= "var timer = \'10000\';"
                    dest &= "function ReloadAddr(){"
                    dest &= "	window.location.reload();"
                    dest &= "}"
                    dest &= "setTimeout(ReloadAddr, timer);"
                    dest &= "// -->"
                    dest &= "</script>"
                    dest &= "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    dest &= "</HEAD>"
                    dest = dest & "<BODY background=\'" & bg & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    ' scrolldelay = 2^(3-lafStep)*14*32/browserHeight. For lafStep 1 and height 64
                    ' that is 4*448/64 = 28. Each step higher halves the delay, and a taller
                    ' browser gets a shorter delay for the fixed 4-pixel step.
                    dest = dest & "<marquee direction=\'left\' TRUESPEED scrollamount=\'4\' scrolldelay=" & (2 ^ (3 - lafStep) * 14 * 32 / browserHeight).ToString() & " scrollamount=\'4\'><IMG src=\'" & browserImage & "\'></marquee>"
                    dest &= "</BODY></HTML>"
                Case "waitpageaction 0", "waitpageactiond 0", "waitcolumnaction 0", "waitcolumnactiond 0"
                    dest &= "<HTML><HEAD>"
                    dest &= "<script type=\'text/javascript\' language=\'javascript\'>"
                    dest &= "<!--"
                    dest &= "var timer = \'10000\';"
                    dest &= "function ReloadAddr(){"
                    dest &= "	window.location.reload();"
                    dest &= "}"
                    dest &= "setTimeout(ReloadAddr, timer);"
                    dest &= "// -->"
                    dest &= "</script>"
                    dest &= "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    dest &= "</HEAD>"
                    dest = dest & "<BODY background=\'" & bg & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    dest = dest & "<IMG src=\'" & browserImage & "\'>"
                    dest &= "</BODY></HTML>"
                ' These transitions use separate DHTML pages that get the row index as their query
                ' string, and the sub returns without writing dest.
                Case "waitpageaction 1", "waitpageactiond 1", "waitcolumnaction 1", "waitcolumnactiond 1"
                    ' DHTML
                    DirectCast(Me.Controls("mesBrowser" + dan.ToString()), WebBrowser).Navigate(backslashToslash(homeDir & "\dissolve.htm?" + dan.ToString()))
                    Exit Sub
                Case "waitpageaction 2", "waitpageactiond 2", "waitcolumnaction 2", "waitcolumnactiond 2"
                    ' DHTML
                    DirectCast(Me.Controls("mesBrowser" + dan.ToString()), WebBrowser).Navigate(backslashToslash(homeDir & "\spring.htm?" + dan.ToString()))
                    Exit Sub
                Case "waitpageaction 3", "waitpageactiond 3", "waitcolumnaction 3", "waitcolumnactiond 3"
                    ' DHTML
                    DirectCast(Me.Controls("mesBrowser" + dan.ToString()), WebBrowser).Navigate(backslashToslash(homeDir & "\fadein.htm?" + dan.ToString()))
                    Exit Sub
            End Select

        Else
            If icfPanel.page(editPage).message(dan).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                drawText(dan, _
                    icfPanel.page(editPage).message(dan).text, _
                    icfPanel.page(editPage).message(dan).font, _
                    icfPanel.page(editPage).message(dan).fontVertical, _
                    False)
            Else
                Try
                    drawBmp(dan, imageDir & bmpDir(icfPanel.page(editPage).message(dan).bmpFile) & ".bmp", False)
                Catch
                    drawText(dan, _
                        icfPanel.page(editPage).message(dan).text, _
                        icfPanel.page(editPage).message(dan).font, _
                        False, _
                        False)
                End Try
            End If

            ' The page background is chosen by the row count and the page action, so one image
            ' covers all rows.
            Dim bg As String = actfilesDir & "/page/" & icfPanel.danNum & "line" & backslashToslash(pafDir(icfPanel.page(editPage).PageAction)) & ".gif"
            Dim browserImage As String = "./tmp/browser" & dan.ToString() & ".png"


            dest &= "<HTML><HEAD>"
            ' Each row shifts the shared background up by 32px per row index, showing its own
            ' slice; row 2 uses -64px.
            dest = dest & "<style type=\'text/css\'>body{margin:0px; background-position:0px " & (-32 * dan) & "px;}</style>"
            dest &= "</HEAD>"
            dest = dest & "<BODY scroll=\'no\' background=\'" & bg & "\'>"
            dest = dest & "<IMG src=\'" & browserImage & "\' border=\'0\'>"
            dest &= "</BODY></HTML>"
        End If

        ' The HTML is injected through a javascript: URL that rewrites the current document, so no
        ' HTML file is written.
        DirectCast(Me.Controls("mesBrowser" + dan.ToString()), WebBrowser).Navigate("javascript:document.open();document.write('" & dest & "');document.close();")


    End Sub
    ''' <summary>
    ''' Loads the bitmap and scales it with nearest-neighbor sampling to the browser's height,
    ''' keeping its aspect ratio, or to the exact browser size when frameClip is set. It then makes
    ''' white transparent so the background GIF shows through, and saves tmp\browserN.png, which
    ''' browserStart's HTML references. A save failure is shown in a message box rather than thrown,
    ''' so it does not trigger browserStart's text fallback.
    ''' </summary>
    Public Sub drawBmp(ByVal dan As Integer, _
                    ByVal bgImageFile As String, ByVal frameClip As Boolean)

        Dim browserWidth As Integer = Me.Controls("mesBrowser" + dan.ToString()).Width
        Dim browserHeight As Integer = Me.Controls("mesBrowser" + dan.ToString()).Height
        Dim bgImage As Bitmap = GU.BmpFileToBitmap32fit(bgImageFile, False)
        Dim dest As Bitmap
        If frameClip = True Then
            dest = New Bitmap(browserWidth, browserHeight)
        Else
            ' Int floors the width; a 96x16 bitmap in a 64-pixel-high browser becomes
            ' Int(96*64/16) = 384 pixels wide.
            dest = New Bitmap(CInt(Int(bgImage.Width * browserHeight / bgImage.Height)), browserHeight)
        End If

        Dim gra As Graphics = Graphics.FromImage(dest)
        ' 補間方法として最近傍補間を指定する
        gra.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor

        gra.DrawImage(bgImage, 0, 0, dest.Width, dest.Height)

        dest.MakeTransparent(Color.White)
        Try
            savePng(dest, tmpDir & "\browser" & dan.ToString() & ".png")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & tmpDir & "\browser" & dan.ToString() & ".png", , )
        End Try

        gra.Dispose()
        dest.Dispose()
        bgImage.Dispose()

    End Sub

    ''' <summary>
    ''' Works like drawBmp but renders the text to a bitmap first, and makes black rather than white
    ''' transparent.
    ''' </summary>
    Public Sub drawText(ByVal dan As Integer, _
                    ByVal text As String, _
                    ByVal font As Font, _
                    ByVal fontVertical As Boolean, ByVal frameClip As Boolean)

        Dim browserWidth As Integer = Me.Controls("mesBrowser" + dan.ToString()).Width
        Dim browserHeight As Integer = Me.Controls("mesBrowser" + dan.ToString()).Height
        Dim bgImage As Bitmap = GU.TextToBitmap32fit(text, font, fontVertical, False)
        Dim dest As Bitmap
        If frameClip = True Then
            dest = New Bitmap(browserWidth, browserHeight)
        Else
            dest = New Bitmap(CInt(Int(bgImage.Width * browserHeight / bgImage.Height)), browserHeight)
        End If

        Dim gra As Graphics = Graphics.FromImage(dest)
        ' 補間方法として最近傍補間を指定する
        gra.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor

        ' Uses the source-rectangle overload in pixel units, so the whole rendered text bitmap is
        ' stretched onto the destination.
        gra.DrawImage(bgImage, _
                              New Rectangle(New Point(0, 0), New Size(dest.Width, dest.Height)), _
                              0, 0, bgImage.Width, bgImage.Height, GraphicsUnit.Pixel)

        dest.MakeTransparent(Color.Black)

        Try
            savePng(dest, tmpDir & "\browser" & dan.ToString() & ".png")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & tmpDir & "\browser" & dan.ToString() & ".png", , )
        End Try

        gra.Dispose()
        dest.Dispose()
        bgImage.Dispose()

    End Sub

End Class
