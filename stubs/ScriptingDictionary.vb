' Stand-in for the Windows Scripting Runtime's Scripting.Dictionary, which is a COM class that
' this machine does not have. CreateObject("Scripting.Dictionary") finds this class by its ProgId.
' It holds only what codeModule.storelinePmacroOut uses: the default indexed property, where
' reading a key that is not there yet adds it and gives Empty (Nothing, which compares equal to 0),
' and writing sets the key's value.
<System.Runtime.InteropServices.ProgId("Scripting.Dictionary")>
Public Class ScriptingDictionary
    Private ReadOnly items As New Dictionary(Of Object, Object)

    Default Public Property Item(ByVal key As Object) As Object
        Get
            If Not items.ContainsKey(key) Then
                items.Add(key, Nothing)
            End If
            Return items(key)
        End Get
        Set(ByVal value As Object)
            items(key) = value
        End Set
    End Property
End Class
