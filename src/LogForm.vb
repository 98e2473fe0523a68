''' <summary>
''' Declares the log form with no members in this body.
''' </summary>
Public Class LogForm

End Class
