/*
 * Reads and writes an investigation-status catalog stored as a "book". Each method first asks
 * CLS_MAESTRA, through GetHeaderTableName(BookName), for the physical table name and does nothing
 * further when that name comes back empty. Reads run SELECT text built with string.Format through
 * SqlHelper and map rows with GetEntityObject(DataRow). Inserts and updates go through
 * Functions.InsertinBook/UpdateinBook keyed by BookName, and deletes call a stored procedure with
 * the resolved table name. Failures are rethrown as a new Exception that carries only the original
 * message, and InstallDefaultValues uses the read, insert and update methods to seed or reconcile
 * the catalog.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    public class CLS_EstatusInvestigacionDAL
    {
        #region Constructores
        /// <summary>
        /// Backing field for ConnectionString; it stays null when the configuration supplies no
        /// system connection string, so a caller must set it before any data method runs.
        /// </summary>
        private string connectionString;
        /// <summary>
        /// Holds the table name resolved by the last write, delete or list call; each of those
        /// methods resolves it again before use, so no call depends on a value left by an earlier
        /// one.
        /// </summary>
        private string vRelTableName = string.Empty;
        /// <summary>
        /// Book key passed both to GetHeaderTableName and to InsertinBook/UpdateinBook; the
        /// physical table name is derived from it rather than hard-coded.
        /// </summary>
        public const string BookName = "EstatusInvestigacion";

        /// <summary>
        /// Constructor.
        /// </summary>
        public CLS_EstatusInvestigacionDAL()
        {
            #region Connection String

            // An empty or null configured value leaves ConnectionString unassigned instead of
            // overwriting it with an empty string.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }

            #endregion
        }

        #endregion

        #region Propiedades

        /// <summary>
        ///  Gets or sets a value indicating connection string in sql server.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return connectionString;
            }
            set
            {
                connectionString = value;
            }
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Devuelve una lista de objetos CLS_EstatusInvestigacionInfo
        /// </summary>
        public List<CLS_EstatusInvestigacionInfo> GetEntityObject()
        {
            try
            {
                CLS_EstatusInvestigacionInfo info = new CLS_EstatusInvestigacionInfo();
                CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                // The table name is looked up on every call, so a change in the master mapping is
                // picked up without recreating this object.
                string tableName = oMaestra.GetHeaderTableName(BookName);
                List<CLS_EstatusInvestigacionInfo> lista = new List<CLS_EstatusInvestigacionInfo>();

                // An unresolved table name yields an empty list rather than null, which
                // InstallDefaultValues treats the same as an empty table.
                if (!string.IsNullOrEmpty(tableName))
                {
                    // The row mapper reads columns by the names in
                    // CLS_EstatusInvestigacionInfo.strTabla, so this column list must supply those
                    // names or the mapping throws.
                    foreach (DataRow item in SqlHelper.ExecuteDatatable(string.Format(@"SELECT Id, EstatusInvestigacion, Descripcion FROM {0}", tableName), this.ConnectionString).Rows)
                    {
                        lista.Add(GetEntityObject(item));

                    }
                }
                return lista; 
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception with the same message, not the original
                // exception type.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Maps one row into a new info object; a column holding DBNull leaves the matching
        /// property at whatever the new object already holds.
        /// </summary>
        public CLS_EstatusInvestigacionInfo GetEntityObject(DataRow row)
        {
            CLS_EstatusInvestigacionInfo _oCls = new CLS_EstatusInvestigacionInfo();

            try
            {
                // Convert.ToInt32 accepts any numeric column type here, so an Id stored as bigint
                // or decimal still maps as long as it fits in an int.
                if (row[CLS_EstatusInvestigacionInfo.strTabla.IdAttribute] != DBNull.Value)
                { _oCls.Id = Convert.ToInt32(row[CLS_EstatusInvestigacionInfo.strTabla.IdAttribute]); }

                // The column named by PrimaryAttributeName fills the Estatus property, and the
                // same column name is used when inserting and updating.
                if (row[CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName] != DBNull.Value)
                { _oCls.Estatus = row[CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName].ToString(); }

                if (row[CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename] != DBNull.Value)
                { _oCls.Descripcion = row[CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename].ToString(); }

                return _oCls;
            }
            catch (Exception ex)
            {
                // Errors such as a missing column come back as a new Exception carrying only the
                // message.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Devuelve un objeto CLS_EstatusInvestigacionInfo que se especifica en el objeto.
        /// </summary>
        /// <param name="id">ID primario para buscar en la tabla.</param>
        public CLS_EstatusInvestigacionInfo GetEntityObject(int id)
        {
            try
            {
                CLS_EstatusInvestigacionInfo info = new CLS_EstatusInvestigacionInfo();
                CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = oMaestra.GetHeaderTableName(BookName);
                

                // Unlike the list overload, an unresolved table name returns null here, so callers
                // must check for null in both the not-found and not-configured cases.
                if (!string.IsNullOrEmpty(tableName))
                {
                    // The id is an int, so it is formatted as plain digits; for example id 3
                    // produces "WHERE Id= 3".
                    DataTable _dt = SqlHelper.ExecuteDatatable(string.Format(@"SELECT Id, EstatusInvestigacion, Descripcion FROM {0} WHERE Id= {1}", tableName, id), this.ConnectionString);
                    // Only the first returned row is mapped; an empty result gives null.
                    if (_dt != null && _dt.Rows.Count > 0)
                    {
                        return GetEntityObject(_dt.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Inserta un nuevo registro en la tabla EstatusInvestigacion en base a informacion de objeto proporcionado.
        /// </summary>
        /// <param name="Articulo69Info">Objeto de tipo CLS_EstatusInvestigacionInfo a insertar.</param>
        /// <returns>ID de registro agregado.</returns>
        public int Insert(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            try
            {
                // A null argument skips everything and falls through to the final return of 0.
                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> _lstFields = new List<CLS_FieldValues>();

                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName, Articulo69Info.Estatus, ModEnums.FieldType.Varchar));
                    // Descripcion.ToString() throws when Descripcion is null, and that surfaces as
                    // the rewrapped exception from the catch below.
                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename, Articulo69Info.Descripcion.ToString(), ModEnums.FieldType.Varchar));
                    
                    CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                    // The resolved table name only decides whether the insert runs; InsertinBook
                    // receives BookName, not the table name.
                    vRelTableName = oMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(vRelTableName))
                    {
                        
                        // Only Estatus and Descripcion are sent; the new Id comes from
                        // InsertinBook, so any Id set on the argument is ignored.
                        int id = Functions.InsertinBook(BookName, _lstFields, null, ConnectionString);

                        return id;

                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // 0 means no insert was attempted, either because the argument was null or because the
            // table name did not resolve.
            return 0;
        }
        /// <summary>
        /// Inserta un nuevo registro en la tabla EstatusInvestigacion en base a informacion de row proporcionado.
        /// </summary>
        /// <param name="nRow">Row con la informacion a insertar.</param>
        /// <returns>ID de registro agregado.</returns>
        public int Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> _lstFields = new List<CLS_FieldValues>();

                    // DBNull.ToString() returns an empty string, so a row with a null status or
                    // description writes "" rather than failing.
                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName, nRow[CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName].ToString(), ModEnums.FieldType.Varchar));
                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename, nRow[CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename].ToString(), ModEnums.FieldType.Varchar));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                    vRelTableName = oMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(vRelTableName))
                    {

                        // Same write path as the object overload; only the source of the two field
                        // values differs.
                        int id = Functions.InsertinBook(BookName, _lstFields, null, ConnectionString);

                        return id;

                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Returns 0 under the same conditions as the object overload.
            return 0;
        }
        /// <summary>
        /// Actualiza un registro de la tabla EstatusInvestigacion en base a informacion de objeto proporcionado.
        /// </summary>
        /// <param name="Articulo69Info">Objeto de tipo CLS_EstatusInvestigacionInfo a actualizar.</param>
        /// <returns>Registros afectados.</returns>
        public int Update(CLS_EstatusInvestigacionInfo Articulo69Info)
        {
            int rowAfect;
            try 
            {

                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> _lstFields = new List<CLS_FieldValues>();

                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName, Articulo69Info.Estatus, ModEnums.FieldType.Varchar));
                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename, Articulo69Info.Descripcion.ToString(), ModEnums.FieldType.Varchar));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                    vRelTableName = oMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(vRelTableName))
                    {
                        // The record is chosen by Articulo69Info.Id, which is passed separately
                        // and is not part of the field list, so only status and description
                        // change.
                        rowAfect = Functions.UpdateinBook(BookName, _lstFields, null, Articulo69Info.Id, this.ConnectionString);
                        return rowAfect;
                    }

                    
                }

                // int.MinValue marks "nothing attempted" for updates, unlike the 0 that Insert
                // returns in the same situation.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Actualiza un registro de la tabla EstatusInvestigacion en base a informacion de row proporcionado.
        /// </summary>
        /// <param name="nRow">Row con la informacion a actualizar.</param>
        /// <returns>Registros afectados.</returns>
        public int Update(DataRow nRow)
        {
            int rowAfect;
            try
            {

                if (nRow != null)
                {
                    List<CLS_FieldValues> _lstFields = new List<CLS_FieldValues>();

                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName, nRow[CLS_EstatusInvestigacionInfo.strTabla.PrimaryAttributeName].ToString(), ModEnums.FieldType.Varchar));
                    _lstFields.Add(new CLS_FieldValues(CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename, nRow[CLS_EstatusInvestigacionInfo.strTabla.DescripcionAttributename].ToString(), ModEnums.FieldType.Varchar));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                    vRelTableName = oMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(vRelTableName))
                    {
                        // The Id column must hold a value; DBNull makes Convert.ToInt32 throw,
                        // which is reported through the rewrapped exception.
                        rowAfect = Functions.UpdateinBook(BookName, _lstFields, null, Convert.ToInt32(nRow[CLS_EstatusInvestigacionInfo.strTabla.IdAttribute]), this.ConnectionString);
                        return rowAfect;
                    }


                }

                // Same int.MinValue result for a null row or an unresolved table.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Eliminar un registro de la tabla EstatusInvestigacion.
        /// </summary>
        /// <param name="id">Id de registro el cual se va a eliminar.</param>
        /// <returns>Registros afectados.</returns>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                vRelTableName = oMaestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(vRelTableName))
                {
                    // The stored procedure receives the physical table name in quotes and the
                    // numeric id; if it returns no value, ExecuteScalar yields null and
                    // Convert.ToInt32 turns that into 0.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("EXEC Sp_EliminateBook '{0}',{1}", vRelTableName, id), this.ConnectionString));
                }

                // int.MinValue signals that the table name did not resolve and no delete was
                // attempted.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Devuelve la lista de EstatusInvestigacion.
        /// </summary>
        /// <returns>DataTable</returns>
        public DataTable ListaEstatusInvestigacion()
        {
            // When the table name does not resolve, this empty DataTable, with no columns, is what
            // the caller gets back.
            DataTable dtModulo = new DataTable();
            try
            {
                CLS_MAESTRA oMaestra =  new CLS_MAESTRA() { ConnectionString = this.ConnectionString};
                vRelTableName = oMaestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(vRelTableName))
                {
                    // The query reads the backing field directly, which holds the same value as
                    // the ConnectionString property.
                    return dtModulo = SqlHelper.ExecuteDatatable(string.Format(@"SELECT Id, EstatusInvestigacion, Descripcion FROM {0}", vRelTableName), this.connectionString);
                }

                return dtModulo;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Install default options
        /// </summary>
        public bool InstallDefaultValues()
        {
            CLS_EstatusInvestigacionInfo _oCls;

            try
            {
                // The current rows are fetched once; both Id checks below use this snapshot, so
                // writes made in the first branch do not change what the second branch sees.
                List<CLS_EstatusInvestigacionInfo> lista = GetEntityObject();
                CLS_EstatusInvestigacionInfo oEnProceso = lista.FirstOrDefault(o => o.Id == 1);
                CLS_EstatusInvestigacionInfo oConcluido = lista.FirstOrDefault(o => o.Id == 2);

                // A populated table without Id 2 has ids 1 to 4 overwritten with the standard
                // values and four more statuses inserted; for example, rows with ids 5 and 6 only
                // would trigger this branch and then the next one as well.
                if (lista != null && lista.Count > 0 && oConcluido == null)
                {
                    CLS_EstatusInvestigacionInfo Info = new CLS_EstatusInvestigacionInfo()
                    {
                        Id = 1,
                        Estatus = "En Proceso",
                        Descripcion = "Corresponde a los expedientes que se encuentran en proceso o abiertos"
                    };
                    // Update results are ignored, so an id in 1 to 4 that does not exist is not
                    // created here.
                    Update(Info);

                    CLS_EstatusInvestigacionInfo Info2 = new CLS_EstatusInvestigacionInfo()
                    {
                        Id = 2,
                        Estatus = "Cerrado",
                        Descripcion = "Corresponde a los expedientes que se encuentran cerrados"
                    };
                    Update(Info2);

                    CLS_EstatusInvestigacionInfo Info3 = new CLS_EstatusInvestigacionInfo()
                    {
                        Id = 3,
                        Estatus = "Suspendido",
                        Descripcion = "Corresponde a los expedientes que se encuentran suspendidos por aplicación de continuidad"
                    };
                    Update(Info3);

                    CLS_EstatusInvestigacionInfo Info4 = new CLS_EstatusInvestigacionInfo()
                    {
                        Id = 4,
                        Estatus = "Liberado",
                        Descripcion = "Corresponde a los expedientes que se han liberado de cuestionamiento"
                    };
                    Update(Info4);

                    CLS_EstatusInvestigacionInfo Info5 = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "No Liberado",
                        Descripcion = "Corresponde a los expedientes que no se han liberado de cuestionamiento"
                    };
                    // These four rows receive new ids from InsertinBook rather than fixed ones.
                    Insert(Info5);

                    CLS_EstatusInvestigacionInfo Info6 = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "Desechado",
                        Descripcion = "Corresponde a los expedientes que por algún motivo se han desechado por SAT"
                    };
                    Insert(Info6);

                    CLS_EstatusInvestigacionInfo Info7 = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "Autodeterminado",
                        Descripcion = "Corresponde a los expedientes donde el contribuyente se ha autodeterminado"
                    };
                    Insert(Info7);

                    CLS_EstatusInvestigacionInfo Info8 = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "Sin EDO CTA",
                        Descripcion = "Corresponde a los expedientes donde no se han entregado estados de cuenta y no se han revisado"
                    };
                    Insert(Info8);
                } 

                // Runs independently of the branch above, so a table with neither Id 1 nor Id 2
                // gets both the overwrites and the extra "Recaudado" row.
                if (lista != null && lista.Count > 0 && oEnProceso == null)
                {
                    CLS_EstatusInvestigacionInfo Info = new CLS_EstatusInvestigacionInfo()
                    {
                        Estatus = "Recaudado",
                        Descripcion = "Corresponde a los expedientes que han sido recaudados por la autoridad"
                    };
                    Insert(Info);
                }


                // An empty snapshot, which also covers an unresolved table name, seeds all nine
                // statuses in list order; Id values are left unset and assigned by the insert.
                if (lista != null && lista.Count <= 0)
                {
                    // A fresh list replaces the empty snapshot and is used only to drive the
                    // inserts below.
                    lista = new List<CLS_EstatusInvestigacionInfo>();
                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "En Proceso";
                    _oCls.Descripcion = "Corresponde a los expedientes que se encuentran en proceso o abiertos";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Cerrado";
                    _oCls.Descripcion = "Corresponde a los expedientes que se encuentran cerrados";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Suspendido";
                    _oCls.Descripcion = "Corresponde a los expedientes que se encuentran suspendidos por aplicación de continuidad";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Recaudado";
                    _oCls.Descripcion = "Corresponde a los expedientes que han sido recaudados por la autoridad";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Liberado";
                    _oCls.Descripcion = "Corresponde a los expedientes que se han liberado de cuestionamiento";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "No Liberado";
                    _oCls.Descripcion = "Corresponde a los expedientes que no se han liberado de cuestionamiento";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Desechado";
                    _oCls.Descripcion = "Corresponde a los expedientes que por algún motivo se han desechado por SAT";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Autodeterminado";
                    _oCls.Descripcion = "Corresponde a los expedientes donde el contribuyente se ha autodeterminado";
                    lista.Add(_oCls);

                    _oCls = new CLS_EstatusInvestigacionInfo();
                    _oCls.Estatus = "Sin EDO CTA";
                    _oCls.Descripcion = "Corresponde a los expedientes donde no se han entregado estados de cuenta y no se han revisado";
                    lista.Add(_oCls);

                    // Insert results are not checked; if the table name does not resolve, each
                    // Insert returns 0 and the method still reports true.
                    foreach (CLS_EstatusInvestigacionInfo item in lista)
                    {
                        Insert(item);
                    }

                    // true is returned only by the full-seed path.
                    return true;
                }

                // false covers both a table that already had ids 1 and 2, where nothing is
                // written, and the partial-repair paths above, which did write rows.
                return false;
            }
            catch (Exception ex)
            {
                // Any failure during seeding stops at that point; rows already written are not
                // rolled back here.
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
