''' <summary>
''' Extends the inherited message with a step action string, and adds a copy method and value-based
''' equality over text, font settings, bmpFile and stepAction.
''' </summary>
Public Class StepMessageClass
    Inherits MessageClass
    Public stepAction As String

    Public Sub New()
        '''''デフォルトのテキスト設定を入れる'''''
        text = ""
        font = New Font("MS UI Gothic", 22)
        bmpFile = My.Resources.inputtext
        ' stepAction takes its default from a resource string, and equality compares it as text.
        stepAction = My.Resources.clearback

    End Sub

    '複製作成
    Public Function Clone() As StepMessageClass
        ' Copies field by field; font is copied as a reference, so the clone and the source share
        ' one Font object.
        Dim ret As New StepMessageClass()
        ret.text = Me.text
        ret.font = Me.font
        ret.bmpFile = Me.bmpFile
        ret.stepAction = Me.stepAction
        Return ret
    End Function
    '等しいか調べる
    Public Shared Operator =(ByVal c1 As StepMessageClass, _
                             ByVal c2 As StepMessageClass) As Boolean
        ' This catches the same instance and also both sides being Nothing, so the next check only
        ' returns False when exactly one side is Nothing.
        If c1 Is c2 Then
            Return True
        End If
        If c1 Is Nothing OrElse c2 Is Nothing Then
            Return False
        End If
        '値が等しいか比較
        If c1.text <> c2.text OrElse c1.font.Name <> c2.font.Name _
            OrElse c1.font.Size <> c2.font.Size _
            OrElse c1.font.Style <> c2.font.Style _
            OrElse c1.bmpFile <> c2.bmpFile _
            OrElse c1.stepAction <> c2.stepAction Then
            ' Fonts match by name, size and style, so two separate Font objects with the same
            ' settings count as equal.
            Return False
        End If

        Return True
    End Operator
    '等しくないか調べる
    Public Shared Operator <>(ByVal c1 As StepMessageClass, _
                             ByVal c2 As StepMessageClass) As Boolean
        ' Defined as the negation of =, so it follows the same Nothing rules.
        Return Not (c1 = c2)
    End Operator

End Class
