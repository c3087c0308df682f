/*
 * Forwards project-status summary queries and the consolidated-table operations to
 * CLS_EstatusProyectos_DAL. Each call creates a new DAL, so no connection or state is shared
 * between calls. The database-name and table-name arguments are passed through unchanged.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
	public class CLS_EstatusProyectos_BAL

	{
		#region "Constructor"
		public CLS_EstatusProyectos_BAL()
		{ }

		#endregion

		#region "Metodos"
		/// <summary>
		/// Only this summary takes two database names, one for eBook and one for Estuder; the other
		/// summaries take the eBook database alone.
		/// </summary>
		public DataTable Resumen(string EbookDB, string EstuderBD)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.Resumen(EbookDB, EstuderBD);
		}

		public DataTable ResumenAud(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenAud(EbookDB);
		}

		public DataTable ResumenZalrevik(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenZalrevik(EbookDB);
		}

		public DataTable ResumenProveedores(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenProveedores(EbookDB);
		}

		public DataTable ResumenClientes(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenClientes(EbookDB);
		}

		public DataTable ResumenCanc(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenCanc(EbookDB);
		}

		public DataTable ResumenPolizas(string EbookDB)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenPolizas(EbookDB);
		}

		/// <summary>
		/// Reads whichever table name the caller supplies; pair it with existConsolidado when the
		/// consolidated table may not exist yet.
		/// </summary>
		public DataTable ResumenConsolidado(string TableName)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.ResumenConsolidado(TableName);
		}

		public bool existConsolidado()
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			return _CLS_EstatusProyectos.existConsolidado();
		}

		/// <summary>
		/// The DAL gets the same table twice, once by reference and once by value. Any replacement
		/// it assigns to the ref argument lands in this method's local parameter and is not seen by
		/// the caller.
		/// </summary>
		public void insertBulk(DataTable dt, string TableName)
		{
			CLS_EstatusProyectos_DAL _CLS_EstatusProyectos = new CLS_EstatusProyectos_DAL();
			_CLS_EstatusProyectos.InsertBulk(ref dt, dt, TableName);
		}

		#endregion
	}
}
