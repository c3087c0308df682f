
/*
 * Wraps a single package identifier, IdPaquete, whose FieldNames text is the property name itself.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	public class CLS_PaqueteInfo
	{
		private string sIdPaquete;

        public class FieldNames
        {
			public const string IdPaquete = "IdPaquete";
		};

		public CLS_PaqueteInfo()
		{
			
		}

		public string IdPaquete
		{
			get{ return sIdPaquete;}
			set{ sIdPaquete = value;}
		}

    }

}
