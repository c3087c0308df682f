/*
 * Describes the book for the catalogue of CFDI relation types. The constructor puts a
 * UuidRelationDataLayer into the inherited data-layer field. GetBookStructure builds the book and
 * template metadata from that data layer's BookName. GetTemplateFieldCollection supplies the
 * template's three default fields. Both overrides wrap any failure in a new Exception whose
 * message starts with a fixed prefix and keeps the original as InnerException.
 */
using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

internal sealed class CfdiRelationBookBuilder : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_TipoRelacionCFDI_BAL
{

    #region Constructors

    public CfdiRelationBookBuilder() : base(string.Empty)
    {
        // Assigns the inherited m_TipoRelacionCFDIDAL field, so GetBookStructure reads BookName
        // from a UuidRelationDataLayer built with an empty string.
        m_TipoRelacionCFDIDAL = new UuidRelationDataLayer(string.Empty);
    }

    #endregion

    #region Methods
    /// <summary>
    /// Obtiene la estructura del libro de los tipos de relaciones del CFDI
    /// </summary>
    /// <param name="ConnectionString"></param>
    /// <returns></returns>
    public override CLS_BookStructure GetBookStructure(string ConnectionString)
    {
        try
        {
            // The same BookName string names the book and describes the template, which ties both
            // to this one data layer.
            CLS_BookInfo bookInfo = new CLS_BookInfo
            {
                Description = "Catálogo de los tipos de relaciones del CFDI",
                IsForModule = true,
                Name = m_TipoRelacionCFDIDAL.BookName.ToString()
            };
            CLS_Template template = new CLS_Template()
            {
                Description = m_TipoRelacionCFDIDAL.BookName.ToString(),
                Fields = GetTemplateFieldCollection(),
                Version = "v1"
            };
            return new CLS_BookStructure(ConnectionString , bookInfo , "Catálogo de los tipos de relaciones del CFDI" , template);
        }
        catch (Exception Exp)
        {
            // The thrown message is this prefix followed by the inner message, and Exp is kept as
            // InnerException.
            throw new Exception("ERROR AL OBTENER LA ESTRUCTURA DEL LIBRO -> " + Exp.Message, Exp);
        }
    }

    /// <summary>
    /// Obtiene los campos por defecto que debe contener el template para el RelacionCFDI
    /// </summary>
    /// <returns></returns>
    public override CLS_Template_Field_Collection GetTemplateFieldCollection()
    {
        try
        {
            CLS_Template_Field_Collection templateFieldCollection = new CLS_Template_Field_Collection();
            
            // All fields sit at X 5 and are stacked 20 units apart on Y (5, 25, 45), while
            // TabIndex rises by 4 (4, 8, 12), so tab order follows the vertical order.
            templateFieldCollection.Add(new CLS_Template_Fields
            {
                Coord_X = 5,
                Coord_Y = 5,
                Description = "Clave",
                FieldName = "Clave",
                FieldType = "NVARCHAR(255)",
                Hide = false,
                Length = 100,
                Letter = string.Empty,
                Read_Only = false,
                SectionType = 'E',
                TabIndex = 4,
                Width = 150
            });

            templateFieldCollection.Add(new CLS_Template_Fields
            {
                Coord_X = 5,
                Coord_Y = 25,
                Description = "Descripcion",
                FieldName = "Descripcion",
                FieldType = "NVARCHAR(255)",
                Hide = false,
                Length = 500,
                Letter = string.Empty,
                Read_Only = false,
                SectionType = 'E',
                TabIndex = 8,
                Width = 150
            });

            // IdForFilter is the only BIGINT field and the only one with a non-empty Letter; its
            // Width of 112 is narrower than the 150 of the two text fields.
            templateFieldCollection.Add(new CLS_Template_Fields
            {
                Coord_X = 5,
                Coord_Y = 45,
                Description = "IdForFilter",
                FieldName = "IdForFilter",
                FieldType = "BIGINT",
                Hide = false,
                Length = 500,
                Letter = "L",
                Read_Only = false,
                SectionType = 'E',
                TabIndex = 12,
                Width = 112
            });

            return templateFieldCollection;
        }
        catch (Exception Exp)
        {
            throw new Exception("ERROR AL OBTENER LA COLECCIÓN DE CAMPOS DEL TEMPLATE -> " + Exp.Message, Exp);
        }
    }

    #endregion

}
