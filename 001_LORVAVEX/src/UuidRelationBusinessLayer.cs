/*
 * Defines the eBook book structure for related UUIDs. The constructor swaps in CfdiRelatedUuidDal
 * as the data layer. GetBookStructure then builds the book info and the template from that layer's
 * BookName and from the five fields that GetTemplateFieldCollection produces. Both overrides wrap
 * any failure in an Exception that keeps the original as its inner exception.
 */
using System;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using BookStructure = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure;
using eBook = LORVAVEX.MINETRA.CoreFoundation.eBook;
using eBOOK = LORVAVEX.MINETRA.CoreFoundation.eBOOK;

/// <summary>
/// Capa de business del libro de UUID relacionados
/// </summary>
internal sealed class UuidRelationBusinessLayer : CLS_UUIDRelacionadoCFDI_BAL
{
    /// <summary>
    /// The base constructor receives an empty string, and the replacement data layer on the next
    /// line is built the same way; GetBookStructure takes the schema connection string as its own
    /// argument.
    /// </summary>
    public UuidRelationBusinessLayer() : base(string.Empty)
    {
        // GetBookStructure reads BookName from this field, so it has to be assigned before that
        // method runs.
        m_UUIDRelacionadoCFDIDAL = new CfdiRelatedUuidDal(string.Empty);
    }

    #region Methods

    /// <summary>
    /// Get book structure
    /// </summary>
    /// <param name="p_SchemaConnectionString">Schema connection string</param>
    /// <returns>Book structure</returns>
    public override BookStructure GetBookStructure(string p_SchemaConnectionString)
    {
        try
        {
            var v_Base = new eBook.EntityObjects.CLS_BookInfo();
            v_Base.Description = StringLookup.wk(996415788);
            v_Base.IsForModule = true;
            // The book Name and the template Description both come from the data layer's BookName.
            v_Base.Name = this.m_UUIDRelacionadoCFDIDAL.BookName.ToString();
            // The template version is fixed at 1.0, and its fields are rebuilt on every call.
            var v_Template = new eBook.BusinessLayer.CLS_Template { Description = this.m_UUIDRelacionadoCFDIDAL.BookName.ToString(), Fields = this.GetTemplateFieldCollection(), Version = "1.0" };
            return new BookStructure(p_SchemaConnectionString, v_Base, v_Base.Description, v_Template);
        }
        catch (Exception ex)
        {
            // The original exception is passed as the inner exception, so its type and stack trace
            // are kept.
            throw new Exception("[CLS_UUIDRelacionadoCFDI_BAL.GetBookStructure] Error al consultar la estructura del libro [UUIDRelacionadoCFDI]" + ex.Message, ex);
        }
    }

    /// <summary>
    /// Procedimiento para obtener la colecion de plantillas
    /// </summary>
    /// <returns>Colección de campos de la plantilla</returns>
    public override eBOOK.BusinessLayer.CLS_Template_Field_Collection GetTemplateFieldCollection()
    {
        try
        {
            var v_FieldsList = new eBOOK.BusinessLayer.CLS_Template_Field_Collection();
            // Fields sit in one column at X 5. Y rises by 20 per field (5, 25, 45, 65, 85) and
            // TabIndex by 4 (4 to 20), so a sixth field following the pattern would sit at Y 105
            // with TabIndex 24. The two DropDownList fields use Letter D, and the TextBox fields
            // leave it empty.
            v_FieldsList.Add(new eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 5, Description = "CFDIOrigen", FieldName = "CFDIOrigen", FieldType = "DropDownList", Hide = false, Length = 100, Letter = "D", Read_Only = false, SectionType = 'E', TabIndex = 4, Width = 112 });
            v_FieldsList.Add(new eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 25, Description = "CFDIRelacionado", FieldName = "CFDIRelacionado", FieldType = "TextBox", Hide = false, Length = 50, Letter = string.Empty, Read_Only = false, SectionType = 'E', TabIndex = 8, Width = 200 });
            v_FieldsList.Add(new eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 45, Description = "UUIDMaestra", FieldName = "UUIDMaestra", FieldType = "TextBox", Hide = false, Length = 500, Letter = string.Empty, Read_Only = false, SectionType = 'E', TabIndex = 12, Width = 200 });
            v_FieldsList.Add(new eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 65, Description = "TipoRelacion", FieldName = "TipoRelacion", FieldType = "DropDownList", Hide = false, Length = 500, Letter = "D", Read_Only = false, SectionType = 'E', TabIndex = 16, Width = 112 });
            v_FieldsList.Add(new eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 85, Description = "Comentarios", FieldName = "Comentarios", FieldType = "TextBox", Hide = false, Length = 500, Letter = string.Empty, Read_Only = false, SectionType = 'E', TabIndex = 20, Width = 200 });

            return v_FieldsList;
        }
        catch (Exception ex)
        {
            throw new Exception("[CLS_TipoRelacionCFDI_BAL.GetTemplateFieldCollection] Error al consultar la colección de campos [UUIDRelacionadoCFDI]" + ex.Message, ex);
        }
    }
    #endregion
}
