Imports System.Drawing.Text

Partial Class GU3000N

    'Bitmapテキスト作成 1色
    Public Function TextToBitmap(
        ByVal text As String, ByVal font As Font,
        ByVal fontVertical As Boolean, ByVal imgwidth As Integer, ByVal imgheight As Integer, ByVal invertf As Boolean) _
    As Bitmap
        ' The caller owns the returned bitmap.
        Dim img As New Bitmap(imgwidth, imgheight)
        Dim fgcolorbrush As Brush
        Dim grp As Graphics = Graphics.FromImage(img)
        Dim sf As New StringFormat
        Dim d As Integer

        Dim LayoutSize As Integer = &H10000

        If invertf = True Then
            grp.Clear(Color.LightGreen)
            fgcolorbrush = Brushes.Black
        Else
            grp.Clear(Color.Black)
            fgcolorbrush = Brushes.LightGreen
        End If
        ' Single-bit rendering without antialiasing keeps every pixel either foreground or
        ' background colour.
        grp.TextRenderingHint = TextRenderingHint.SingleBitPerPixelGridFit

        If fontVertical = True Then
            sf.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.MeasureTrailingSpaces
            grp.RotateTransform(270!)

            'テキスト描画。文字実寸より狭い幅を指定することで文字の半分以降が切れて描画されるため "文字の実寸" 取得に使用
            d = grp.MeasureString(text, font, LayoutSize, sf).Width
            ' Under the 270-degree rotation, x runs vertically, so this negative x centres the
            ' text on moduleDotY, 2 dots lower.
            grp.DrawString(text, font, fgcolorbrush,
                          -1 * (CommonModule.GU.moduleDotY / 2) - d / 2 - 2, 0, sf) '2px空け
        Else
            sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            d = grp.MeasureString(text, font, LayoutSize, sf).Height
            ' This centres the text height in moduleDotY, 2 dots lower. For example, moduleDotY=32
            ' and d=20 give y=8.
            grp.DrawString(text, font, fgcolorbrush,
                          0, (CommonModule.GU.moduleDotY - d) / 2 + 2, sf) '2px空け
        End If

        TextToBitmap = img
        grp.Dispose()
        sf.Dispose()
    End Function

    Public Function TextToBitmapFrame(
        ByVal text As String, ByVal font As Font, ByVal fontVertical As Boolean, ByVal invertf As Boolean) _
   As Bitmap
        Return TextToBitmap(text, font, fontVertical, CommonModule.GU.moduleDotX, CommonModule.GU.moduleDotY, invertf)
    End Function

    '横32ドットで割り切れる最小幅の画像を生成する
    Public Function TextToBitmap32fit(
        ByVal text As String, ByVal font As Font, ByVal fontVertical As Boolean, ByVal invertf As Boolean) _
   As Bitmap
        '適当な大きさのBitmap作る（これでは文字列の幅はわからないため）
        Dim img As New Bitmap(1, 1)
        Dim grp As Graphics = Graphics.FromImage(img)

        Dim sf As New StringFormat
        Dim textLength As Integer
        Dim b As Bitmap

        Dim LayoutSize As Integer = &H10000  'GDIのキャンバスの上限 65536？ 透かし文字列の幅取得には大きめの値でないと文字長がおかしな値となる

        If fontVertical = True Then
            sf.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.MeasureTrailingSpaces
            grp.RotateTransform(270!)
            textLength = grp.MeasureString(text, font, LayoutSize, sf).Height
        Else
            sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            textLength = grp.MeasureString(text, font, LayoutSize, sf).Width
        End If
        ' The width rounds textLength up to a multiple of 32. For example, 40 gives 64, 32 gives
        ' 32 and 0 gives 32.
        b = TextToBitmap(text, font, fontVertical, 32 * ((textLength - 1) \ 32 + 1), CommonModule.GU.moduleDotY, invertf)
        img.Dispose()
        grp.Dispose()
        sf.Dispose()

        Return b
    End Function


    'BMPファイルをモジュールサイズの枠に描いたBitmapを作成する
    Public Function BmpFileToBitmapFrame(ByVal file As String, ByVal invertf As Boolean) As Bitmap
        Return BmpFileToBitmap(file, False, invertf)
    End Function

    '横32ドットで割り切れる最小幅のBMPファイル画像を生成する
    Public Function BmpFileToBitmap32fit(ByVal file As String, ByVal invertf As Boolean) As Bitmap
        Return BmpFileToBitmap(file, True, invertf)
    End Function

    ''' <summary>
    ''' Draws the file at its own size on a black frame moduleDotY high: moduleDotX wide, or with
    ''' fit32 the file's width rounded up to a multiple of 32. A missing or unreadable file throws.
    ''' </summary>
    Private Function BmpFileToBitmap(ByVal file As String, ByVal fit32 As Boolean, ByVal invertf As Boolean) As Bitmap
        ' The file is opened as a stream so its path is resolved like every other file the
        ' program reads.
        Using fs As New System.IO.FileStream(file, System.IO.FileMode.Open, System.IO.FileAccess.Read), src As Image = Image.FromStream(fs)
            Dim w As Integer = CommonModule.GU.moduleDotX
            If fit32 Then w = 32 * ((src.Width - 1) \ 32 + 1)
            Dim img As New Bitmap(w, CommonModule.GU.moduleDotY)
            Using grp As Graphics = Graphics.FromImage(img)
                grp.Clear(Color.Black)
                grp.DrawImage(src, 0, 0, src.Width, src.Height)
            End Using
            If invertf = True Then
                For x As Integer = 0 To img.Width - 1
                    For y As Integer = 0 To img.Height - 1
                        Dim c As Color = img.GetPixel(x, y)
                        img.SetPixel(x, y, Color.FromArgb(255 - c.R, 255 - c.G, 255 - c.B))
                    Next
                Next
            End If
            Return img
        End Using
    End Function

    ''' <summary>
    ''' Packs a picture into the module's image bytes in readBmpFile's layout: column by column, one
    ''' byte per 8-row band from the top, the top dot of a band in bit 7. A dot is lit where the
    ''' picture is bright. Gives width * (height \ 8) bytes; a 384 x 32 frame gives 1536.
    ''' </summary>
    Public Function bitmapToBmpH(ByVal image As Bitmap, ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim bands As Integer = height \ 8
        Dim data(width * bands - 1) As Byte
        Dim v As Integer
        For x As Integer = 0 To width - 1
            For b As Integer = 0 To bands - 1
                v = 0
                For k As Integer = 0 To 7
                    v = v * 2
                    If x < image.Width AndAlso b * 8 + k < image.Height AndAlso image.GetPixel(x, b * 8 + k).GetBrightness >= 0.5 Then v = v + 1
                Next
                data(x * bands + b) = v
            Next
        Next
        Return data
    End Function

End Class
