/*
 * Loads the rows of the table registered under the Aud_Sucursales book prefix and maps them to
 * CLS_SucursalInfo objects. GetSucursalesTable resolves the table name through CLS_MAESTRA and
 * runs a plain select with this instance's ConnectionString. GetSucursales calls it and copies
 * each column into a property. Unlike the series reader there is no Active filter, so every row
 * with a positive num_doc is returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_SucursalDAL
    {
        #region CONFIG
        /// <summary>
        /// Prefix that GetHeaderTableName turns into the real table name on each query.
        /// </summary>
        public const string m_BookNamePrefix = "Aud_Sucursales";
        public string ConnectionString { get; set; }
        private string TableName = string.Empty;

        /// <summary>
        /// Constructor de clase
        /// </summary>        
        public CLS_SucursalDAL()
        {
            // ConnectionString is taken from the global configuration only when that value is
            // non-empty. Callers can still set or replace it before calling the GET methods.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            { ConnectionString = CONFIG.SystemConnectionString; }
        }
        #endregion

        #region GET
        /// <summary>
        /// Obtiene las Sucursales configuradas en el sistema.
        /// Retorna conjunto de Sucursales validas
        /// </summary>        
        public List<CLS_SucursalInfo> GetSucursales()
        {
            try
            {
                var tabla = this.GetSucursalesTable();
                List<CLS_SucursalInfo> sucs = new List<CLS_SucursalInfo>();
                // An empty or null result produces an empty list rather than null.
                if (tabla != null && tabla.Rows.Count > 0)
                {
                    foreach (DataRow info in tabla.Rows)
                    {
                        // Every column except num_doc is copied as text through ToString, so a
                        // NULL address column arrives as an empty string rather than null. Id
                        // cannot be NULL here because the query requires num_doc>0.
                        sucs.Add(new CLS_SucursalInfo
                        {
                            Id = info["num_doc"] != null ? Convert.ToInt32(info["num_doc"]) : 0,
                            Nombre = info["Nombre"] != null ? info["Nombre"].ToString() : "",
                            RFC = info["Rfc"] != null ? info["Rfc"].ToString() : "",
                            Calle = info["Calle"] != null ? info["Calle"].ToString() : "",
                            NoExterior = info["NoExterior"] != null ? info["NoExterior"].ToString() : "",
                            NoInterior = info["NoInterior"] != null ? info["NoInterior"].ToString() : "",
                            Colonia = info["Colonia"] != null ? info["Colonia"].ToString() : "",
                            Referencia = info["Referencia"] != null ? info["Referencia"].ToString() : "",
                            Localidad = info["Localidad"] != null ? info["Localidad"].ToString() : "",
                            Municipio = info["Municipio"] != null ? info["Municipio"].ToString() : "",
                            Estado = info["Estado"] != null ? info["Estado"].ToString() : "",
                            Pais = info["Pais"] != null ? info["Pais"].ToString() : "",
                            CodigoPostal = info["CodigoPostal"] != null ? info["CodigoPostal"].ToString() : "",
                            Telefono = info["Telefono"] != null ? info["Telefono"].ToString() : "",
                            LugarExpedicion = info["LugarExpedicion"] != null ? info["LugarExpedicion"].ToString() : ""
                        });
                    }
                }
                return sucs;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Obtiene la tabla de Sucursales configuradas en el sistema.
        /// Retorna conjunto de Sucursales validas
        /// </summary>        
        public DataTable GetSucursalesTable()
        {
            try
            {
                var mbook = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string bookname = mbook.GetHeaderTableName(m_BookNamePrefix);
                // The only filter is num_doc>0, so rows with zero, negative or NULL ids are left
                // out.
                string query = String.Format(@"select * from {0} where (num_doc>0)", bookname);

                DataTable tabla = SqlHelper.ExecuteDatatable(query, ConnectionString);
                return tabla;
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }
        #endregion
    }
}
