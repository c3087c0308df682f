/*
 * Maps the CLS_ComplementosPagosInfo field names to SAT-suffixed names through overrides and
 * repeats them as constants in Fields. Code written against the base FieldNames type can read
 * SAT-named data by receiving this instance.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	using System;
	using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
	
	public class CLS_ComplementosPagosSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ComplementosPagosInfo.FieldNames
	{

        public CLS_ComplementosPagosSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// Id is the one override here without the SAT suffix. It returns NUM_DOC, the same name
        /// the other Pagos field maps in this namespace return for their ID member.
        /// </summary>
        public override string Id { get { return "NUM_DOC"; } }
        public override string Version { get { return "VersionSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        public override string OperacionBookId { get { return "OperacionBookIdSAT"; } }
        public override string OperacionGenericId { get { return "OperacionGenericIdSAT"; } }

        public class Fields
		{
            // Propiedades
            public const string Id = "Num_Doc";
            public const string Version = "VersionSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string OperacionBookId = "OperacionBookIdSAT";
            public const string OperacionGenericId = "OperacionGenericIdSAT";

        }
    }
}

#pragma warning restore 1591
