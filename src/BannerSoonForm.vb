''' <summary>
''' Declares the class with an empty body that adds no behavior of its own.
''' </summary>
Public Class BannerSoonForm

End Class
