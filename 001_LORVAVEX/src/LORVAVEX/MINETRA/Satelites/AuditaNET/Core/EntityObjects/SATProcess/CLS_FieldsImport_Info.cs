using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// Información de Campos para Importar a un Software Administrativo.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("{Producto} - {BookOrigen} - {BookDestino}")]
    public class CLS_FieldsImport_Info
    {
        /// <summary>
        /// Crea un nuevo objeto de la clase <see cref="CLS_FieldsImport_Info"/>.
        /// </summary>
        public CLS_FieldsImport_Info()
        {
        }

        private int um_doc;
        /// <summary>
        /// Obtiene o establece el identificador.
        /// </summary>
        public int Id
        {
            get { return um_doc; }
            set { um_doc = value; }
        }

        private string producto;
        /// <summary>
        /// Obtiene o establece el Producto destino.
        /// </summary>
        public string Producto
        {
            get { return producto; }
            set { producto = value; }
        }

        private string bookOrigen;
        /// <summary>
        /// Obtiene o establece el Libro Origen.
        /// </summary>
        public string BookOrigen
        {
            get { return bookOrigen; }
            set { bookOrigen = value; }
        }

        private string bookDestino;
        /// <summary>
        /// Obtiene o establece el Libro Destino.
        /// </summary>
        public string BookDestino
        {
            get { return bookDestino; }
            set { bookDestino = value; }
        }

        private string bookDestinoInterno;
        /// <summary>
        /// Obtiene o establece el Libro Destino Interno.
        /// </summary>
        public string BookDestinoInterno
        {
            get { return bookDestinoInterno; }
            set { bookDestinoInterno = value; }
        }

        private List<CLS_FieldsImportDetail_Info> detalle;
        /// <summary>
        /// Obtiene o estabclece el detalle de los campos.
        /// </summary>
        public List<CLS_FieldsImportDetail_Info> Detalle
        {
            get { return detalle; }
            set { detalle = value; }
        }

        /// <summary>
        /// Define los nombres de los campos.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Id.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// Producto.
            /// </summary>
            public const string Producto = "Producto";
            /// <summary>
            /// Book Origen.
            /// </summary>
            public const string BookOrigen = "BookOrigen";
            /// <summary>
            /// Book Destino.
            /// </summary>
            public const string BookDestino = "BookDestino";
            /// <summary>
            /// Book Destino Interno.
            /// </summary>
            public const string BookDestinoInterno = "BookDestinoInterno";
        }
    }
}
