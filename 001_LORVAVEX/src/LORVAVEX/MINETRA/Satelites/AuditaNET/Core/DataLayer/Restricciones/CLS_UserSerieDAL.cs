/*
 * Keeps the user-to-series assignments stored in the book with prefix Aud_UserSerie, where each
 * row ties a user in AsignadoAUsuario to a Serie. GetUserSerie and DeleteByUser take a raw SQL
 * condition that is pasted into the WHERE clause. Insert and Update instead pass field lists to
 * the Functions helpers. All methods use this instance's ConnectionString, which the constructor
 * seeds from the global configuration.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Restricciones
{
    internal class CLS_UserSerieDAL
    {
        #region CONFIG
        /// <summary>
        /// Book prefix resolved to the physical table name before each statement.
        /// </summary>
        public const string m_BookNamePrefix = "Aud_UserSerie";

        public string ConnectionString { get; set; }
        private string TableName = string.Empty;

        // <summary>
        // Constructor de clase
        // </summary>
        public CLS_UserSerieDAL()
        {
            // The property stays null when the global connection string is empty, so the caller
            // must then assign ConnectionString before any call.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            { ConnectionString = CONFIG.SystemConnectionString; }
        }
        #endregion

        #region GET
        /// <summary>
        /// Filtro is inserted verbatim after "and", so it must be a non-empty, valid SQL boolean
        /// expression such as AsignadoAUsuario = 'x'. Text values inside it must already be quoted.
        /// </summary>
        public List<CLS_UserSerieInfo> GetUserSerie(string Filtro)
        {
            List<CLS_UserSerieInfo> info = new List<CLS_UserSerieInfo>();

            try
            {
                CLS_MAESTRA mbook = new CLS_MAESTRA() { ConnectionString = ConnectionString};
                string bookname = mbook.GetHeaderTableName(m_BookNamePrefix);
                // Fails early with an explicit message when the book has no registered table,
                // instead of sending a query with no table name.
                if (string.IsNullOrEmpty(bookname))
                    { throw new Exception("No existe book Aud_UserSerie..."); }

                String query = String.Format(@"select * from {0} where (num_doc>0) and {1};", bookname, Filtro);
                DataTable table = SqlHelper.ExecuteDatatable(query, ConnectionString);

                if (table != null && table.Rows.Count > 0)
                {
                    foreach (DataRow r in table.Rows)
                    {
                        CLS_UserSerieInfo a = new CLS_UserSerieInfo();
                        // num_doc is converted without a NULL check, and the num_doc>0 filter
                        // keeps NULLs out. Usuario and Serie are set only when the column is not
                        // DBNull; otherwise they keep the defaults of CLS_UserSerieInfo.
                        a.Id = Convert.ToInt32(r["num_doc"]);
                        if (r["AsignadoAUsuario"] != System.DBNull.Value) { a.Usuario = r["AsignadoAUsuario"].ToString(); }
                        if (r["Serie"] != System.DBNull.Value) { a.Serie = r["Serie"].ToString(); }
                        info.Add(a);
                    }
                }
                return info;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion

        #region DELETE
        // <summary>
        // Metodo para eliminar los registros que cumplen el filtro
        // </summary>
        // <param name="Filtro">Condicion de la clausula WHERE</param>
        // <returns>Cantidad de filas afectadas</returns>
        public int DeleteByUser(string Filtro)
        {

            try
            {
                // A null or empty filter is rejected up front with an explicit message. Any
                // non-empty text is used as the condition as it stands, and every matching row is
                // removed.
                if (!string.IsNullOrEmpty(Filtro))
                {
                    CLS_MAESTRA mbook = new CLS_MAESTRA() { ConnectionString = ConnectionString};
                    string bookname = Functions.GetHeaderTableName(m_BookNamePrefix);

                    string query = String.Format(@"DELETE FROM {0} WHERE {1};", bookname, Filtro);
                    // Returns the number of rows the DELETE removed, zero when nothing matched.
                    return SqlHelper.ExecuteNonQuery(query, ConnectionString);
                }
                else
                {
                    throw new Exception("No recibí los parámetros necesarios para ejecutar esta funcion.");
                }

            }
            catch (Exception ex)
            {
                // Every failure, including the empty-filter case, is prefixed with a method label,
                // written to the console and rethrown as a plain Exception holding only that text.
                string Mensaje = string.Format("CLS_UserSerieInfoDAO.DeleteByUser: {0}", ex.Message);
                Console.WriteLine(Mensaje);
                throw new Exception(Mensaje);
            }

        }
        #endregion

        #region INSERT
        // <summary>
        // Inserta la asignación de serie a usuario
        // </summary>
        // <param name="UserSerieInfo">Información de Usuario y Serie</param>
        // <returns>Entero con la cantidad de filas afectadas</returns>
        public int Insert(CLS_UserSerieInfo UserSerieInfo)
        {
            try
            {
                if (UserSerieInfo != null)
                {
                    List<CLS_FieldValues> fvals = new List<CLS_FieldValues>();

                    // Only the two assignment columns are sent and num_doc is left out; the int
                    // that Functions.InsertinBook returns is passed back unchanged.
                    fvals.Add(new CLS_FieldValues("AsignadoAUsuario", UserSerieInfo.Usuario, ModEnums.FieldType.TYPE_TEXT));
                    fvals.Add(new CLS_FieldValues("Serie", UserSerieInfo.Serie, ModEnums.FieldType.TYPE_TEXT));

                    return Functions.InsertinBook(m_BookNamePrefix, fvals, null, ConnectionString);
                }
                else
                {
                    throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");
                }
            }
            catch (Exception ex)
            {
                string Mensaje = string.Format("CLS_UserInfoDAL.Insert: {0}", ex.Message);
                Console.WriteLine(Mensaje);
                throw new Exception(Mensaje);
            }
        }
        #endregion

        #region UPDATE
        public int Update(CLS_UserSerieInfo UserSerieInfo)
        {
            try
            {
                if (UserSerieInfo != null)
                {
                    List<CLS_FieldValues> fvals = new List<CLS_FieldValues>();

                    // Id is sent twice, as the num_doc field value and as the separate row
                    // argument to UpdateinBook, so it should be an Id read back through
                    // GetUserSerie.
                    fvals.Add(new CLS_FieldValues("num_doc".ToString(), UserSerieInfo.Id.ToString(), ModEnums.FieldType.TYPE_INT));
                    fvals.Add(new CLS_FieldValues("AsignadoAUsuario", UserSerieInfo.Usuario, ModEnums.FieldType.TYPE_TEXT));
                    fvals.Add(new CLS_FieldValues("Serie", UserSerieInfo.Serie, ModEnums.FieldType.TYPE_TEXT));

                    return Functions.UpdateinBook(m_BookNamePrefix, fvals, null, UserSerieInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception("No recibí los parámetros necesarios para ejecutar esta funcion.");
                }

            }
            catch (Exception ex)
            {
                // Same error handling as Insert and DeleteByUser: console output, then a plain
                // Exception with the prefixed message.
                string Mensaje = string.Format("CLS_UserSerieInfoDAL.Update: {0}", ex.Message);
                Console.WriteLine(Mensaje);
                throw new Exception(Mensaje);
            }

        }
        #endregion
    }
}
