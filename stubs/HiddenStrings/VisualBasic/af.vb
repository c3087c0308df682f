' Stand-in for the hidden-string helper af.ev of 003 (xCNC280010, ProductsService, LicenseService2012).
' It decodes nothing: it returns the key as text, "af:<key>". The jobs whose strings are hidden
' (the SOAP method names of ProductsService and LicenseService2012, xCNC280010's texts) get these keys, not their text.
Public NotInheritable Class af

    Private Sub New()
    End Sub

    Public Shared Function ev(ByVal key As Integer) As String
        Return "af:" & key.ToString()
    End Function

End Class
