/*
 * Checks a connection string for the Espirit database, either that it connects or that the
 * database is empty, and creates a new CLS_ExportarEspirit_DAL for each call.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
	public class CLS_ExportarEspirit_BAL
	{

		#region Constructors

		public CLS_ExportarEspirit_BAL()
		{ }

		#endregion

		public bool VerificaConexionEspirit(string StringConexionEspirit)
		{
			CLS_ExportarEspirit_DAL _CLS_ExportarEspirit = new CLS_ExportarEspirit_DAL();
			return _CLS_ExportarEspirit.VerificaConexionEspirit(StringConexionEspirit);
		}

		/// <summary>
		/// Whatever the DAL decides about emptiness is returned unchanged as the bool result.
		/// </summary>
		public bool CompruebaBaseVaciaEspirit(string StringConexionEspirit)
		{
			CLS_ExportarEspirit_DAL _CLS_ExportarEspirit = new CLS_ExportarEspirit_DAL();
			return _CLS_ExportarEspirit.CompruebaBaseVaciaEspirit(StringConexionEspirit);
		}
	}
}
