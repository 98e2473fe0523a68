''' <summary>
''' Holds one message's text, font, vertical flag and bitmap file string; Clone copies every field,
''' and the operators compare field values instead of references.
''' </summary>
Public Class MessageClass
    Public text As String = ""
    Public font As Font
    Public fontVertical As Boolean
    Public bmpFile As String

    Public Sub New()
        text = ""
        font = New System.Drawing.Font("MS UI Gothic", 22)
        fontVertical = False
        bmpFile = My.Resources.inputtext
    End Sub

    Public Function Clone() As MessageClass
        Clone = New MessageClass
        Clone.text = text
        ' Only the Font reference is copied, so the clone and the original share one Font object.
        Clone.font = font
        Clone.fontVertical = fontVertical
        Clone.bmpFile = bmpFile
    End Function


    Public Shared Operator =(ByVal c1 As MessageClass, ByVal c2 As MessageClass) As Boolean

        If System.Object.ReferenceEquals(c1, c2) Then Return True
        If c1 Is Nothing OrElse c2 Is Nothing Then Return False


        If c1.text <> c2.text Then Return False
        If c1.fontVertical <> c2.fontVertical Then Return False
        ' Fonts count as equal when name, size and style match, even if they are separate Font
        ' objects.
        If c1.font.Name <> c2.font.Name Then Return False
        If c1.font.Size <> c2.font.Size Then Return False
        If c1.font.Style <> c2.font.Style Then Return False
        If c1.bmpFile <> c2.bmpFile Then Return False

        Return True

    End Operator

    Public Shared Operator <>(ByVal c1 As MessageClass, ByVal c2 As MessageClass) As Boolean
        Return Not c1 = c2
    End Operator
End Class
