''' <summary>
''' Holds one document's arrays for dannum rows and pagenum pages. The sized constructor marks each
''' row by whether it has steps, sizes the page text, font and bitmap arrays by rows without steps
''' times pages, and sizes the step arrays by the total step count.
''' </summary>
Public Class icfDataClass
    Public version As String             'ファイルフォーマットバージョン
    Public dannum As Integer             '段数
    Public linef() As Boolean            '行存在フラグ（スチップオフがあればTrue）
    Public pagenum As Integer            'ページ数
    Public pagetext() As String
    Public pagefont() As String
    Public pagefontvertical() As Boolean
    Public pagebmpfile() As String
    Public pageaction() As String
    Public linestep() As Integer         '1段が持つページ数（ステップ)
    Public steptext() As String
    Public stepfont() As String
    Public stepfontvertical() As String
    Public stepbmpfile() As String
    Public stepaction() As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' sNum gives each row's step count, and zero marks a row without steps. For example, dNum 3,
    ''' sNum {0,4,2} and pNum 5 give a=1 and b=2, so page arrays of 5, linestep of 2 and step arrays
    ''' of 6.
    ''' </summary>
    Public Sub New(dNum As Integer, pNum As Integer, sNum() As Integer)
        Dim i, a, b, mpageNum As Integer
        dannum = dNum
        ReDim linef(dannum - 1)
        mpageNum = 0
        For i = 0 To dNum - 1
            mpageNum = mpageNum + sNum(i)
        Next i
        a = 0
        b = 0
        For i = 0 To dNum - 1
            If sNum(i) = 0 Then
                a = a + 1
                linef(i) = False
            Else
                b = b + 1           'b:有効な行数
                linef(i) = True
            End If
        Next i
        pagenum = pNum
        ReDim pagetext(a * pagenum - 1)
        ReDim pagefont(a * pagenum - 1)
        ReDim pagefontvertical(a * pagenum - 1)
        ReDim pagebmpfile(a * pagenum - 1)
        ' pageaction has one entry per page, not per page and row.
        ReDim pageaction(pagenum - 1)

        ReDim linestep(b - 1)
        ReDim steptext(mpageNum - 1)
        ReDim stepfont(mpageNum - 1)
        ReDim stepfontvertical(mpageNum - 1)
        ReDim stepbmpfile(mpageNum - 1)
        ReDim stepaction(mpageNum - 1)
    End Sub
End Class
