Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Starts the program once, as MyApplication does (Form1's default instance shown), on one UI
''' thread that every test then runs its steps on. The program's folders are set apart by giving
''' it a culture of their own, and are removed afterwards; user settings go where HOME points.
''' </summary>
Public Class App
    Implements IDisposable

    Public Const Culture As String = "fi-FI"
    Private Shared ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly hadRoot As Boolean = Directory.Exists("/zaltevan")

    Public Sub New()
        Dim t As New Thread(Sub()
                                For Each a In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Run(Sub()
                zalteVan.My.MySettings.Default.Culture = Culture
                zalteVan.My.MySettings.Default.initialized = False
                zalteVan.My.MyProject.Forms.Form1.Show()
            End Sub)
    End Sub

    Public Shared ReadOnly Property Form1 As Form1
        Get
            Return zalteVan.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>
    ''' Runs a step on the UI thread and hands back what it threw.
    ''' </summary>
    Public Shared Sub Run(ByVal a As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            work.Add(Sub()
                         Try
                             a()
                             Application.DoEvents()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>
    ''' Calls a private handler of the program by name, as its event would.
    ''' </summary>
    Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Lays out a new panel of n lines, the lines in stepLines in step mode, as panelReset and
    ''' layout do after the panel settings change.
    ''' </summary>
    Public Shared Sub NewPanel(ByVal n As Integer, ParamArray stepLines() As Integer)
        Form1.panelReset()
        icfPanel.danNum = n
        For i As Integer = 0 To 7
            icfPanel.linef(i) = Array.IndexOf(stepLines, i) >= 0
        Next
        icfPanel.layout()
        icfPanel.display()
    End Sub

    ''' <summary>
    ''' Clicks the preview of line dan.
    ''' </summary>
    Public Shared Sub ClickLine(ByVal dan As Integer)
        Invoke(Form1, "mesBrowser_MouseClick", Form1.panelFrame.Controls("lineFrame" & dan).Controls("mesBrowser" & dan), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Public Shared Sub TypeText(ByVal text As String)
        Form1.mesTextBox.Text = text
        Invoke(Form1, "ProcessDialogKey", Keys.Enter)
    End Sub

    Public Shared Function Preview(ByVal dan As Integer) As Byte()
        Return File.ReadAllBytes(tmpDir & "\browser" & dan & ".png")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(homeDir) Then Directory.Delete(homeDir, True)
        If Directory.Exists(PanelTests.panelDir) Then Directory.Delete(PanelTests.panelDir, True)
        If Not hadRoot AndAlso Directory.Exists("/zaltevan") Then Directory.Delete("/zaltevan", True)
    End Sub
End Class

<CollectionDefinition("app")>
Public Class AppCollection
    Implements ICollectionFixture(Of App)
End Class
