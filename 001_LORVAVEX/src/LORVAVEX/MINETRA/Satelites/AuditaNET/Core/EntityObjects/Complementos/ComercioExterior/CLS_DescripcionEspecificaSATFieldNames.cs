/*
 * Overrides the specific-description FieldNames so that Marca, Modelo, SubModelo, NumeroSerie and
 * OperacionId resolve to SAT-suffixed columns. Fields repeats them as constants, and each must
 * match its property.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DescripcionEspecificaSATFieldNames : CLS_DescripcionEspecifica.FieldNames
    {
        #region Propiedades

        public override string Marca
        {
            get { return "MarcaSAT"; }
        }

        public override string Modelo
        {
            get { return "ModeloSAT"; }
        }

        public override string SubModelo
        {
            get { return "SubModeloSAT"; }
        }

        public override string NumeroSerie
        {
            get { return "NumeroSerieSAT"; }
        }

        /// <summary>
        /// The same string is used as OperacionId in the foreign-trade and related-CFDI SAT names.
        /// </summary>
        public override string OperacionId
        {
            get { return "OperacionIdSAT"; }
        }

        #endregion properties

        #region subclasses

        /// <summary>
        /// The const copies of the overrides, for places that need a compile-time constant.
        /// </summary>
        public class Fields
        {
            public const string Marca = "MarcaSAT";
            public const string Modelo = "ModeloSAT";
            public const string SubModelo = "SubModeloSAT";
            public const string NumeroSerie = "NumeroSerieSAT";
            public const string OperacionId = "OperacionIdSAT";
        }
        #endregion
    }
}
