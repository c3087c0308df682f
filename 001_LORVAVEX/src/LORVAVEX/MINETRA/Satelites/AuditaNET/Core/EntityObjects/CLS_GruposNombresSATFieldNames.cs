/*
 * Overrides the inherited CLS_GruposNombresInfo.FieldNames properties to return SAT-suffixed
 * names. DataBaseFieldName holds the same strings as constants.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_GruposNombresSATFieldNames : Zalrevik.Core.EntityObjects.CLS_GruposNombresInfo.FieldNames
    {
        #region "  Constantes  "
        /// <summary>
        /// Every name takes the SAT suffix except Id, which stays "NUM_DOC".
        /// </summary>
        public class DataBaseFieldName
        {
            public const string Id = "NUM_DOC";
            public const string Nombre = "NombreSAT";
            public const string Descripcion = "DescripcionSAT";
            public const string MesGrupo = "MesGrupoSAT";
            public const string AnioGrupo = "AnioGrupoSAT";
        }
        #endregion

        #region "  Propiedades  "

        /// <summary>
        /// These literals duplicate the DataBaseFieldName constants, so a change must be made in
        /// both places.
        /// </summary>
        public override string Descripcion
        {
            get
            {
                return "DescripcionSAT";
            }
        }

        public override string Id
        {
            get
            {
                return "NUM_DOC";
            }
        }

        public override string Nombre
        {
            get
            {
                return "NombreSAT";
            }
        }

        public override string MesGrupo
        {
            get
            {
                return "MesGrupoSAT";
            }
        }

        public override string AnioGrupo
        {
            get
            {
                return "AnioGrupoSAT";
            }
        }
        #endregion
    }
}
