Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>Un campo de texto de la plantilla de un libro (Book_Template_Fields).</summary>
    Public Class CLS_DOC_GRL01

#Region "Propiedades"
        ''' <summary>Id del campo (IDFIELD); 0 si no está dado de alta.</summary>
        Public Property Id_Dato01 As Integer
        ''' <summary>El libro (su plantilla) al que pertenece el campo.</summary>
        Public Property Cve_Doc As Integer
        Public Property Plantilla As Integer
        Public Property Nombre As String
        Public Property Nom_Col As String
        Public Property Dato_Gen As String
        Public Property Documentacion As String
        Public Property Tipo_Sec As Char = "E"c
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Idx_Tab As Short
        Public Property Longitud As Short
        Public Property Width As Short
        Public Property Oculto As String
        Public Property Llave As String
        Public Property C_Dato As Integer
        Public Property O_Dato As Char
        Public Property Rel_Def As Char
        Public Property F_Obs As Char = "0"c
#End Region

        ''' <summary>Los campos del libro Cve_Doc (con el nombre Nombre, si se da).</summary>
        Public Shared Function SimpleHelp_FindBy(ByVal Example As CLS_DOC_GRL01) As CLS_DOC_GRL01()
            Dim result As New List(Of CLS_DOC_GRL01)
            For Each r As DataRow In CLS_DocFields.Find(Example.Cve_Doc, Example.Nombre).Rows
                result.Add(New CLS_DOC_GRL01() With {
                    .Id_Dato01 = CInt(r("IDFIELD")), .Cve_Doc = CInt(r("IDTEMPLATE")), .Plantilla = CInt(r("IDTEMPLATE")),
                    .Nombre = CLS_DocFields.Text(r, "FieldName"), .Nom_Col = CLS_DocFields.Text(r, "FieldName"),
                    .Dato_Gen = CLS_DocFields.Text(r, "Description"), .Documentacion = CLS_DocFields.Text(r, "Documentation"),
                    .Tipo_Sec = CLS_DocFields.Text(r, "SectionType").FirstOrDefault(), .Coord_X = CLS_DocFields.Number(r, "Coord_X"),
                    .Coord_Y = CLS_DocFields.Number(r, "Coord_Y"), .Idx_Tab = CLS_DocFields.Number(r, "TabIndex"),
                    .Longitud = CLS_DocFields.Number(r, "Length"), .Width = CLS_DocFields.Number(r, "Width"),
                    .Oculto = If(CBool(r("Hide")), "1", "")})
            Next
            Return result.ToArray()
        End Function

        ''' <summary>Da de alta el campo en la plantilla del libro; devuelve su Id.</summary>
        Public Function Insert() As Integer
            Id_Dato01 = CLS_DocFields.Insert(If(Plantilla > 0, Plantilla, Cve_Doc), If(String.IsNullOrEmpty(Nom_Col), Nombre, Nom_Col), Dato_Gen, "NVARCHAR(" & If(Longitud > 0, Longitud.ToString(), "200") & ")",
                                       Tipo_Sec, Longitud, Width, Coord_X, Coord_Y, Idx_Tab, Oculto = "1", F_Obs = "1"c, Documentacion)
            Return Id_Dato01
        End Function

        ''' <summary>Quita el campo de la plantilla.</summary>
        Public Sub Delete()
            CLS_DocFields.Delete(Id_Dato01)
        End Sub

    End Class

End Namespace
