Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module CommonModule
    ''' <summary>
    ''' DANMAX is an upper index, so editStep has 8 entries, 0 to 7.
    ''' </summary>
    Public Const DANMAX As Integer = 7
    Public Const PAGEMAX As Integer = 49
    Public Const STEPMAX As Integer = 49
    Public appMode As String
    Public editStep(DANMAX) As Integer
    Public icfPanel As PanelClass
    Public icfPanelB As PanelClass
    Public icfPanelP As PanelClass
    Public icfPanelBP As PanelClass
    Public editDan As Integer, editPage As Integer
    Public appDir As String, icfDir As String
    Public homeDir As String
    Public tmpDir As String
    Public workDir As String
    Public imageDir As String
    Public actDir As String
    Public pafDir
    Public lafDir
    Public bmpDir
    Public datDir As String

    Public TmoduleAdd As String
    Public GU As New GU3000N
    Public displayDotX As Integer = 512
    Public displayDotY As Integer = 32
    Public MCB As New GU3000N
    Public gNum As Integer = 5
    Public FromRate As Integer
    Public progress As Integer

    ''' <summary>
    ''' Replaces every \ with /, e.g. "a\b" becomes "a/b". Nothing compares equal to "" in Visual
    ''' Basic, so Nothing returns "" here.
    ''' </summary>
    Public Function backslashToslash(ByVal Text As String) As String
        Dim backs() As String
        Dim backsMake As String
        'バックスラッシュ変換
        If Text <> "" Then
            backs = Text.Split("\")
            backsMake = Join(backs, "/")
            backslashToslash = backsMake
        Else
            backslashToslash = ""
        End If

    End Function
    ''' <summary>
    ''' Replaces every / with \. There is no empty check: "" still gives "", but Nothing makes
    ''' Text.Split throw.
    ''' </summary>
    Public Function slashToBackslash(ByVal Text As String) As String
        Dim backs() As String
        Dim backsMake As String
        'バックスラッシュ変換
        backs = Text.Split("/")
        backsMake = Join(backs, "\")
        slashToBackslash = backsMake
    End Function

    ''' <summary>
    ''' Saves img as PNG through a file stream, so fileName is resolved like every other path the
    ''' program opens; GDI+ would take it as it is.
    ''' </summary>
    Public Sub savePng(ByVal img As Image, ByVal fileName As String)
        Using fs As New IO.FileStream(fileName, IO.FileMode.Create)
            img.Save(fs, System.Drawing.Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Lists the files with extension ext below folder: each file's name without extension, as a
    ''' combo box shows it, mapped to its path below folder without extension ("\name").
    ''' </summary>
    Private Function fileList(ByVal folder As String, ByVal ext As String) As Dictionary(Of String, String)
        Dim list As New Dictionary(Of String, String)
        Dim rel As String
        If IO.Directory.Exists(folder) Then
            For Each f As String In IO.Directory.GetFiles(folder, "*" & ext, IO.SearchOption.AllDirectories)
                rel = slashToBackslash(f.Substring(folder.Length))
                rel = rel.Substring(0, rel.Length - ext.Length)
                list(Mid(rel, InStrRev(rel, "\") + 1)) = rel
            Next
        End If
        Return list
    End Function

    Private Sub fillCombo(ByVal combo As ComboBox, ByVal first As String, ByVal names As Dictionary(Of String, String))
        combo.Items.Clear()
        If first <> "" Then combo.Items.Add(first)
        For Each name As String In names.Keys
            combo.Items.Add(name)
        Next
    End Sub

    'ページアクション一覧（現在の段数用）の読み込み
    Public Sub LoadPageAction()
        pafDir = fileList(actDir & "\page\" & icfPanel.danNum & "line", ".gif")
        fillCombo(Form1.pageActionCombo, "", pafDir)
    End Sub

    'ラインアクション一覧の読み込み
    Public Sub LoadLineAction()
        lafDir = fileList(actDir & "\line", ".laf")
        fillCombo(Form1.lineActionCombo, "", lafDir)
    End Sub

    '画像ファイル一覧の読み込み
    Public Sub LoadBmpFileName()
        bmpDir = fileList(imageDir, ".bmp")
        fillCombo(Form1.bmpCombo, My.Resources.inputtext, bmpDir)
        fillCombo(Form1.lBmpCombo, My.Resources.inputtext, bmpDir)
    End Sub

    ''' <summary>
    ''' Copies a dropped file of extension ext into folder and reports True; a file of another kind
    ''' is left alone.
    ''' </summary>
    Private Function dropCopy(ByVal filename As String, ByVal ext As String, ByVal folder As String) As Boolean
        If LCase(IO.Path.GetExtension(filename)) <> ext Then Return False
        IO.File.Copy(filename, folder & "\" & IO.Path.GetFileName(filename), True)
        Return True
    End Function

    Public Sub pafDrop(ByVal filename As String)
        If dropCopy(filename, ".gif", actDir & "\page\" & icfPanel.danNum & "line") Then LoadPageAction()
    End Sub

    Public Sub lafDrop(ByVal filename As String)
        If dropCopy(filename, ".laf", actDir & "\line") Then
            ' The action's preview picture lies beside it under the same name.
            dropCopy(IO.Path.ChangeExtension(filename, ".gif"), ".gif", actDir & "\line")
            LoadLineAction()
        End If
    End Sub

    Public Sub bmpDrop(ByVal filename As String)
        If dropCopy(filename, ".bmp", imageDir) Then LoadBmpFileName()
    End Sub

    ''' <summary>
    ''' Imports the initial action and bitmap folders shipped in the program's initdata folder into
    ''' homeDir. Returns False, after a message, when that fails.
    ''' </summary>
    Public Function initialLoad() As Boolean
        Try
            copyFolder(appDir & "\initdata", homeDir)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.failed)
            Return False
        End Try
        Return True
    End Function

    Private Sub copyFolder(ByVal src As String, ByVal dest As String)
        Dim name As String
        IO.Directory.CreateDirectory(dest)
        For Each f As String In IO.Directory.GetFiles(src)
            name = slashToBackslash(f)
            IO.File.Copy(f, dest & "\" & Mid(name, InStrRev(name, "\") + 1), True)
        Next
        For Each d As String In IO.Directory.GetDirectories(src)
            name = slashToBackslash(d)
            copyFolder(d, dest & "\" & Mid(name, InStrRev(name, "\") + 1))
        Next
    End Sub
End Module
