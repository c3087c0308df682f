''' <summary>
''' Hashes a string FNV-1a style over its UTF-16 code units, and returns the starting value for a
''' null or empty string.
''' </summary>
Friend NotInheritable Class Helper
    Friend Shared Overloads Function GetHashCode(Str As String) As UInteger
        Dim Hash As UInteger = &H811C9DC5UI
        If Not String.IsNullOrEmpty(Str) Then
            For i As Integer = 0 To Str.Length - 1
                ' Multiplying as Long and masking to 32 bits makes overflow wrap instead of
                ' throwing.
                Hash = CUInt(((AscW(Str.Chars(i)) Xor Hash) * &H1000193L) And &HFFFFFFFFL)
            Next
        End If
        Return CUInt(Hash)
    End Function
End Class
