/*
 * Holds one entry of a paper error catalog: a numeric Id plus key, description and reason strings.
 * Each is a plain get/set over a private field with no validation. Unlike the other paper
 * entities, its column-name class is spelled FieldNames, so code written against FielNames will
 * not find it here.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos {
    public class CLS_Errores_Paper_Info {
        #region Variables
        private int _id;
        private String _clave;
        private String _descripcion;
        private String _motivo; 
        #endregion

        #region Constructor
        public CLS_Errores_Paper_Info() { } 
        #endregion
        #region Nombres de Columnas
        public class FieldNames {
            /// <summary>
            /// Id again maps to NUM_DOC, so catalog rows and document rows share the key column
            /// name.
            /// </summary>
            public const String Id = "NUM_DOC";
            public const String Clave = "Clave";
            public const String Descripcion = "Descripcion";
            public const String Motivo = "Motivo"; 
        }
        #endregion
        #region Propiedades

        /// <summary>
        /// id
        /// </summary>
        public int Id {
            get { return _id; }
            set { _id= value; }
        }

        /// <summary>
        /// clave
        /// </summary>
        public String Clave {
            get { return _clave; }
            set { _clave = value; }
        }


        /// <summary>
        /// Descripcion
        /// </summary>
        public String Descripcion {
            get { return _descripcion; }
            set { _descripcion = value; }
        }

        /// <summary>
        /// motivo
        /// </summary>
        public String Motivo {
            get { return _motivo; }
            set { _motivo = value; }
        }
        #endregion
    }
}
