''' <summary>
''' Holds a page as a fixed array of messages plus an action string, with a deep copy and value
''' equality over both.
''' </summary>
Public Class PageClass
    ''' <summary>
    ''' One message per line, indexes 0 to DANMAX, matching every loop here.
    ''' </summary>
    Public message(DANMAX) As MessageClass
    Public PageAction As String

    Public Sub New()
        Dim i As Integer

        For i = 0 To DANMAX
            message(i) = New MessageClass
        Next

        ' New pages start with the "clearback" resource text as their action.
        PageAction = My.Resources.ResourceManager.GetString("clearback")
    End Sub

    Public Function Clone() As PageClass
        Dim ret As New PageClass
        Dim i As Integer

        For i = 0 To DANMAX
            ' Each slot gets its own copy, so editing the clone's messages leaves this page
            ' unchanged.
            ret.message(i) = Me.message(i).Clone
        Next

        ret.PageAction = CStr(Me.PageAction.Clone)

        Return ret
    End Function

    Public Shared Operator =(ByVal c1 As PageClass, ByVal c2 As PageClass) As Boolean
        Dim i As Integer

        ' The same reference, including both being Nothing, counts as equal before any field is
        ' read.
        If c1 Is c2 Then
            Return True
        End If

        If c1 Is Nothing OrElse c2 Is Nothing Then
            Return False
        End If

        ' The action is compared first, so pages with differing actions skip the message loop.
        If c1.PageAction <> c2.PageAction Then
            Return False
        End If

        For i = 0 To DANMAX
            If c1.message(i) <> c2.message(i) Then
                Return False
            End If
        Next

        Return True
    End Operator

    Public Shared Operator <>(ByVal c1 As PageClass, ByVal c2 As PageClass) As Boolean
        Return Not (c1 = c2)
    End Operator
End Class
