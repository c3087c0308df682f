Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>Un campo numérico de la plantilla de un libro (Book_Template_Fields).</summary>
    Public Class CLS_Doc_Num03

#Region "Propiedades"
        ''' <summary>Id del campo (IDFIELD); 0 si no está dado de alta.</summary>
        Public Property Id_Num As Integer
        ''' <summary>El libro (su plantilla) al que pertenece el campo.</summary>
        Public Property Cve_Doc As Integer
        Public Property Plantilla As Integer
        Public Property Nombre As String
        Public Property Nom_Col As String
        Public Property Dato_Num As String
        Public Property Documentacion As String
        Public Property Tipo_Sec As Char = "E"c
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Idx_Tab As Short
        Public Property Longitud As Short
        Public Property Width As Short
        Public Property Oculto As String
        Public Property Llave As String
        Public Property C_Num As Integer
        Public Property O_Num As Char
        Public Property Rel_Def As Char

#End Region

        ''' <summary>Los campos del libro Cve_Doc (con el nombre Nombre, si se da).</summary>
        Public Shared Function SimpleHelp_FindBy(ByVal Example As CLS_Doc_Num03) As CLS_Doc_Num03()
            Dim result As New List(Of CLS_Doc_Num03)
            For Each r As DataRow In CLS_DocFields.Find(Example.Cve_Doc, Example.Nombre).Rows
                result.Add(New CLS_Doc_Num03() With {
                    .Id_Num = CInt(r("IDFIELD")), .Cve_Doc = CInt(r("IDTEMPLATE")), .Plantilla = CInt(r("IDTEMPLATE")),
                    .Nombre = CLS_DocFields.Text(r, "FieldName"), .Nom_Col = CLS_DocFields.Text(r, "FieldName"),
                    .Dato_Num = CLS_DocFields.Text(r, "Description"), .Documentacion = CLS_DocFields.Text(r, "Documentation"),
                    .Tipo_Sec = CLS_DocFields.Text(r, "SectionType").FirstOrDefault(), .Coord_X = CLS_DocFields.Number(r, "Coord_X"),
                    .Coord_Y = CLS_DocFields.Number(r, "Coord_Y"), .Idx_Tab = CLS_DocFields.Number(r, "TabIndex"),
                    .Longitud = CLS_DocFields.Number(r, "Length"), .Width = CLS_DocFields.Number(r, "Width"),
                    .Oculto = If(CBool(r("Hide")), "1", "")})
            Next
            Return result.ToArray()
        End Function

        ''' <summary>Da de alta el campo en la plantilla del libro; devuelve su Id.</summary>
        Public Function Insert() As Integer
            Id_Num = CLS_DocFields.Insert(If(Plantilla > 0, Plantilla, Cve_Doc), If(String.IsNullOrEmpty(Nom_Col), Nombre, Nom_Col), Dato_Num, "DECIMAL(38,10)",
                                       Tipo_Sec, Longitud, Width, Coord_X, Coord_Y, Idx_Tab, Oculto = "1", False, Documentacion)
            Return Id_Num
        End Function

        ''' <summary>Quita el campo de la plantilla.</summary>
        Public Sub Delete()
            CLS_DocFields.Delete(Id_Num)
        End Sub

    End Class

End Namespace
