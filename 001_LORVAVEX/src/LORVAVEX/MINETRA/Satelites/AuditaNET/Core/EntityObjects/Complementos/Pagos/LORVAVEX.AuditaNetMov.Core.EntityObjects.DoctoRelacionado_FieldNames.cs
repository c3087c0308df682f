/*
 * Supplies SAT-suffixed names for each CLS_DoctoRelacionado field by overriding the base
 * FieldNames properties, for example Folio becomes FolioSAT and ImpPagado becomes ImpPagadoSAT. An
 * instance passed where the base type is expected therefore yields these names. Fields repeats all
 * twelve as constants.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	public class CLS_DoctoRelacionadoSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_DoctoRelacionado.FieldNames
	{

        public CLS_DoctoRelacionadoSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// ID returns NUM_DOC without the SAT suffix, matching the ID name in the other Pagos field
        /// maps here.
        /// </summary>
        public override string ID { get { return "NUM_DOC";  } }
        public override string IdDocumento { get { return "IdDocumentoSAT"; } }
        public override string Serie { get { return "SerieSAT"; } }
        public override string Folio { get { return "FolioSAT"; } }
        public override string MonedaDR { get { return "MonedaDRSAT"; } }
        public override string TipoCambioDR { get { return "TipoCambioDRSAT"; } }
        public override string MetodoDePagoDR { get { return "MetodoDePagoDRSAT"; } }
        public override string NumParcialidad { get { return "NumParcialidadSAT"; } }
        public override string ImpSaldoAnt { get { return "ImpSaldoAntSAT"; } }
        public override string ImpPagado { get { return "ImpPagadoSAT"; } }
        public override string ImpSaldoInsoluto { get { return "ImpSaldoInsolutoSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }

        /// <summary>
        /// Each constant must equal the override of the same name above, since callers may use
        /// either form. For example, Fields.ImpSaldoInsoluto and the ImpSaldoInsoluto property both
        /// give ImpSaldoInsolutoSAT.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string ID = "NUM_DOC";
            public const string IdDocumento = "IdDocumentoSAT";
            public const string Serie = "SerieSAT";
            public const string Folio = "FolioSAT";
            public const string MonedaDR = "MonedaDRSAT";
            public const string TipoCambioDR = "TipoCambioDRSAT";
            public const string MetodoDePagoDR = "MetodoDePagoDRSAT";
            public const string NumParcialidad = "NumParcialidadSAT";
            public const string ImpSaldoAnt = "ImpSaldoAntSAT";
            public const string ImpPagado = "ImpPagadoSAT";
            public const string ImpSaldoInsoluto = "ImpSaldoInsolutoSAT";
            public const string OperacionId = "OperacionIdSAT";
        }
    }
}
#pragma warning restore 1591
