using System.Linq;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Reglas del libro de los tipos de relación entre CFDI: su estructura y los campos de su plantilla.
    /// Cada satélite pone su DAL y puede dar su propia estructura.
    /// </summary>
    public class CLS_TipoRelacionCFDI_BAL
    {
        #region Variables
        protected CLS_TipoRelacionCFDI_DAL m_TipoRelacionCFDIDAL;
        #endregion

        #region Constructores
        public CLS_TipoRelacionCFDI_BAL(string ConnectionString)
        {
            m_TipoRelacionCFDIDAL = new CLS_TipoRelacionCFDI_DAL(ConnectionString);
        }
        #endregion

        #region Métodos

        /// <summary>Estructura del libro para instalarlo en el proyecto.</summary>
        public virtual CLS_BookStructure GetBookStructure(string ConnectionString)
        {
            CLS_BookInfo bookInfo = new CLS_BookInfo { Name = m_TipoRelacionCFDIDAL.BookName, Description = m_TipoRelacionCFDIDAL.BookName, IsForModule = true };
            CLS_Template template = new CLS_Template { Description = m_TipoRelacionCFDIDAL.BookName, Fields = GetTemplateFieldCollection(), Version = "v1" };
            return new CLS_BookStructure(ConnectionString, bookInfo, bookInfo.Description, template);
        }

        /// <summary>Un campo de texto por cada nombre de campo del libro, salvo la llave.</summary>
        public virtual CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection fields = new CLS_Template_Field_Collection();
            int tab = 0;
            foreach (PropertyInfo property in m_TipoRelacionCFDIDAL.FieldName.GetType().GetProperties().Where(p => p.PropertyType == typeof(string) && p.Name != "Id"))
            {
                tab++;
                string name = (string)property.GetValue(m_TipoRelacionCFDIDAL.FieldName, null);
                fields.Add(new CLS_Template_Fields
                {
                    Coord_X = 5, Coord_Y = 5 + (tab - 1) * 20, Description = name, FieldName = name, FieldType = "NVARCHAR(255)",
                    Hide = false, Length = 255, Letter = string.Empty, Read_Only = false, SectionType = 'E', TabIndex = tab * 4, Width = 150
                });
            }
            return fields;
        }

        #endregion
    }
}
