''' <summary>
''' Holds one line as a fixed array of step messages plus a step number; Clone copies each step
''' through its own Clone, and the operators compare by value.
''' </summary>
Public Class LineClass

    ''' <summary>
    ''' Fixed at 50 steps, indices 0 to STEPMAX.
    ''' </summary>
    Public stepmessage(STEPMAX) As StepMessageClass
    Public stepNum As Integer = 1

    Public Sub New()
        Dim i As Integer
        ' Fills every slot so that Clone and the comparison operators never meet an empty element.
        For i = 0 To STEPMAX
            stepmessage(i) = New StepMessageClass
        Next
    End Sub

    Public Function Clone() As LineClass
        Clone = New LineClass
        Dim i As Integer
        For i = 0 To STEPMAX
            Clone.stepmessage(i) = stepmessage(i).Clone
        Next
        Clone.stepNum = stepNum
    End Function

    Public Shared Operator =(ByVal c1 As LineClass, ByVal c2 As LineClass) As Boolean

        If System.Object.ReferenceEquals(c1, c2) Then Return True
        If c1 Is Nothing OrElse c2 Is Nothing Then Return False

        If c1.stepNum <> c2.stepNum Then Return False

        Dim i As Integer
        For i = 0 To STEPMAX
            ' Compares slot by slot with the step type's own operator and stops at the first
            ' difference.
            If c1.stepmessage(i) <> c2.stepmessage(i) Then Return False
        Next

        Return True
    End Operator

    Public Shared Operator <>(ByVal c1 As LineClass, ByVal c2 As LineClass) As Boolean
        Return Not c1 = c2
    End Operator
End Class
