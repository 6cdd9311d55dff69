' The COM host's part for the FSA form: create Interop.PartsOrdering by its ProgId, hand it the VIN
' and the database login from the command line, and show the form.
' Usage: FSAHost.exe VIN Server User Parola   (Server like 127.0.0.1,14330)
Module Program
    Sub Main(ByVal args() As String)
        Dim partsOrdering As Object = CreateObject("lorsadex.FSA.Interop.PartsOrdering")
        partsOrdering.Initialize(args(0), args(1), args(2), args(3))
        partsOrdering.ShowDialog()
    End Sub
End Module
