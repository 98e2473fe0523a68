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
End Module
