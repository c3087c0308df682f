/*
 * Converts rows of an outbox message book into CLS_OutBoxPaper_Info entities, and converts
 * entities or rows back into column values for insert and update. Every database method first
 * creates a CLS_MAESTRA with this instance's connection string and asks it for the header table of
 * the fixed book name. When that name comes back empty, the method returns a sentinel (null, 0,
 * int.MinValue or an empty DataTable) and does not reach the data call. Inserts and updates build
 * a list of CLS_FieldValues keyed by column name and pass it to Functions.InsertinBook or
 * UpdateinBook, while single-record reads, deletes and the pending-queue query send SQL text
 * through SqlHelper. The connection string is set from CONFIG at construction and can be replaced
 * before any call.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// Carries no record state between calls, because each database method resolves the table
    /// again. One instance can serve many calls once ConnectionString holds a value.
    /// </summary>
    public class CLS_OutBoxPaper_DAL
    {
        #region Campos Estáticos

        /// <summary>
        /// The book name given to CLS_MAESTRA.GetHeaderTableName and to
        /// Functions.InsertinBook/UpdateinBook. The physical table name comes from that lookup, not
        /// from this constant.
        /// </summary>
        public const string BookName = "OutBoxIPaper";

        #endregion


        #region Campos
        /// <summary>
        /// Backing field for ConnectionString. It stays null when the configured system connection
        /// string is empty.
        /// </summary>
        private string _ConnString;
        /// <summary>
        /// Overwritten by each method that resolves the table and read right after in that same
        /// method, so no value carries over from one call to the next. GetEntityObject(int) uses a
        /// local variable instead.
        /// </summary>
        private string _TableName = string.Empty;
        #endregion

        #region Constructor

        public CLS_OutBoxPaper_DAL()
        {
            // Copies only a non-empty configured value. Otherwise the caller must assign
            // ConnectionString before using any method that touches the database.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Propiedades Generales
        /// <summary>
        /// Propiedad para obtener o establecer la cadena de conexión
        /// </summary>
        public string ConnectionString
        {
            get { return this._ConnString; }
            set
            {
                this._ConnString = value;
            }
        }


        #endregion

        #region Métodos
        /// <summary>
        /// Método que obtiene la entidad de tipo CLS_OutBoxPaper_Info, desde un registro de tipo DataRow
        /// </summary>
        /// <param name="row">parametro de tipo DataRow</param>
        /// <returns>Retorna la entidad OutBoxPaperInfo</returns>
        public EntityObjects.Paper.CLS_OutBoxPaper_Info GetEntityObject(DataRow row)
        {
            // Created before any column is read, so a DBNull column leaves that property at the
            // entity's default value.
            EntityObjects.Paper.CLS_OutBoxPaper_Info OutBoxPaperInfo = new EntityObjects.Paper.CLS_OutBoxPaper_Info();
            try
            {
                #region Campo ID

                // Columns are read by name, so a row from a table that lacks any of these columns
                // throws, and the exception is rewrapped at the end of the method.
                if (row["ID"] != DBNull.Value)
                {
                    OutBoxPaperInfo.Id = Convert.ToInt32(row["ID"]);
                }

                #endregion

                if (row["Proveedor"] != DBNull.Value)
                {
                    // The Proveedor column fills RFCProveedorPaper, and ProveedorPaper is filled
                    // from its own column just below. Insert and Update write these columns back
                    // with the same pairing.
                    OutBoxPaperInfo.RFCProveedorPaper = row["Proveedor"].ToString();
                }
                if (row["ProveedorPaper"] != DBNull.Value)
                {
                    OutBoxPaperInfo.ProveedorPaper = row["ProveedorPaper"].ToString();
                }
                if (row["Remitente"] != DBNull.Value)
                {
                    OutBoxPaperInfo.Remitente = row["Remitente"].ToString();
                }
                if (row["Destinatario"] != DBNull.Value)
                {
                    OutBoxPaperInfo.Destinatario = row["Destinatario"].ToString();
                }
                if (row["DestinatarioCC"] != DBNull.Value)
                {
                    OutBoxPaperInfo.DestinatarioCC = row["DestinatarioCC"].ToString();
                }
                if (row["Asunto"] != DBNull.Value)
                {
                    OutBoxPaperInfo.Asunto = row["Asunto"].ToString();
                }
                if (row["Mensaje"] != DBNull.Value)
                {
                    OutBoxPaperInfo.ContenidoMensaje = row["Mensaje"].ToString();
                }
                if (row["FechaEnvio"] != DBNull.Value)
                {
                    // A non-null value whose text is empty becomes DateTime.MinValue. Any other
                    // value is converted with Convert.ToDateTime, so a SQL datetime maps directly.
                    if (!string.IsNullOrEmpty(row["FechaEnvio"].ToString()))
                    {
                        OutBoxPaperInfo.FechaEnvio = Convert.ToDateTime(row["FechaEnvio"]);
                    }
                    else
                    {
                        OutBoxPaperInfo.FechaEnvio = DateTime.MinValue;
                    }
                }
                if (row["Bin_Value_1"] != DBNull.Value)
                {
                    // The conversion goes through the value's text, which must read "True" or
                    // "False" as a bit column prints. Text such as "1" would make
                    // Convert.ToBoolean throw a FormatException.
                    OutBoxPaperInfo.EstatusEnvio = Convert.ToBoolean(row["Bin_Value_1"].ToString());
                }
                if (row["Bin_Value_2"] != DBNull.Value)
                {
                    OutBoxPaperInfo.ErrorEnvio = row["Bin_Value_2"].ToString();
                }
                if (row["Title"] != DBNull.Value)
                {
                    // The Title column holds DoctoPago39. All three write paths store it back
                    // under Title.
                    OutBoxPaperInfo.DoctoPago39 = row["Title"].ToString();
                }
                return OutBoxPaperInfo;
            }
            catch (Exception ex)
            {
                // The caller receives a plain System.Exception that carries only the original
                // message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Método que obtiene la entidad de tipo CLS_OutBoxPaper_Info, buscandolo por su Id
        /// </summary>
        /// <param name="id">Descripción: Parámetro de tipo entero.</param>
        /// <returns>Retorna la entidad OutBoxPaperInfo</returns>
        public EntityObjects.Paper.CLS_OutBoxPaper_Info GetEntityObject(int id)
        {
            EntityObjects.Paper.CLS_OutBoxPaper_Info OutBoxPaperInfo = new EntityObjects.Paper.CLS_OutBoxPaper_Info();
            try
            {
                // Looks up the table through a new CLS_MAESTRA that shares this instance's
                // connection string.
                string TableName = new CLS_MAESTRA() { ConnectionString = this.ConnectionString }.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(TableName))
                {
                    // The id is an int, so the formatted filter is always a plain number; for
                    // example, id 42 produces "WHERE ID = 42". The table name is wrapped in
                    // brackets.
                    DataTable dtr = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WHERE ID = {1}", TableName, id), this.ConnectionString);

                    // Returns null in three cases: no table name, no DataTable, or no matching
                    // row. Callers must null-check the result rather than expect an exception.
                    if (dtr != null)
                    {
                        if (dtr.Rows.Count > 0)
                        {
                            // Maps only the first row through the DataRow overload, so both
                            // overloads fill the entity with the same column mapping.
                            return this.GetEntityObject(dtr.Rows[0]);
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
        /// Método que inserta un registro, recibiendo como parametro un objeto de tipo CLS_OutBoxPaper_Info
        /// </summary>
        /// <param name="OutBoxPaperInfo">Descripción: Parámetro de tipo CLS_OutBoxPaper_Info en la que se recibirán 
        /// los datos necesarios para realizar un insert.</param>
        /// <returns>Retorna el ID de la tabla insertada.</returns>
        public int Insert(EntityObjects.Paper.CLS_OutBoxPaper_Info OutBoxPaperInfo)
        {
            // Stays 0 unless InsertinBook returns a value. Null input and an unresolved table also
            // return 0.
            int Id = 0;
            List<CLS_FieldValues> fva;

            try
            {
                if (OutBoxPaperInfo != null)
                {
                    // Each entry pairs a column name with its text value. FechaEnvio is written
                    // with the current culture's DateTime.ToString format, and EstatusEnvio is
                    // written as "1" or "0" with the Boolean field type.
                    fva = new List<CLS_FieldValues>();

                    //Proveedor
                    fva.Add(new CLS_FieldValues("Proveedor", OutBoxPaperInfo.RFCProveedorPaper));
                    //ProveedorPaper
                    fva.Add(new CLS_FieldValues("ProveedorPaper", OutBoxPaperInfo.ProveedorPaper));
                    //Remitente
                    fva.Add(new CLS_FieldValues("Remitente", OutBoxPaperInfo.Remitente));
                    //Destinatario
                    fva.Add(new CLS_FieldValues("Destinatario", OutBoxPaperInfo.Destinatario));
                    //DestinatarioCC
                    fva.Add(new CLS_FieldValues("DestinatarioCC", OutBoxPaperInfo.DestinatarioCC));
                    //Asunto
                    fva.Add(new CLS_FieldValues("Asunto", OutBoxPaperInfo.Asunto));
                    //Mensaje
                    fva.Add(new CLS_FieldValues("Mensaje", OutBoxPaperInfo.ContenidoMensaje));
                    //FechaEnvio
                    fva.Add(new CLS_FieldValues("FechaEnvio", OutBoxPaperInfo.FechaEnvio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DataTime));
                    //EstatusEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_1", OutBoxPaperInfo.EstatusEnvio ? "1" : "0", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    //ErrorEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_2", OutBoxPaperInfo.ErrorEnvio));
                    //DoctoPago39
                    fva.Add(new CLS_FieldValues("Title", OutBoxPaperInfo.DoctoPago39));

                    // The table lookup runs after the list is built and only checks that the book
                    // has a table. InsertinBook receives the book name, not the resolved table
                    // name.
                    CLS_MAESTRA maestra = new CLS_MAESTRA();
                    maestra.ConnectionString = ConnectionString;

                    _TableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(_TableName))
                    {
                        // Whatever InsertinBook returns is passed through as the new record's Id.
                        Id = Functions.InsertinBook(BookName, fva, null, ConnectionString);
                    }
                    else
                    {
                        return 0;
                    }
                }
                else
                {
                    return 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return Id;
        }

        /// <summary>
        /// Método que inserta un registro, recibiendo como parametro un objeto de tipo DataRow
        /// </summary>
        /// <param name="nRow">Descripción: Parámetro de objeto dataRow.</param>
        /// <returns>Retorna el Id de la tabla insertada</returns>
        public int Insert(DataRow nRow)
        {
            // Uses the same sentinel as the entity overload: 0 for a null row or an unresolved
            // table.
            int Id = 0;
            List<CLS_FieldValues> fva;

            try
            {
                if (nRow != null)
                {
                    // Most values are copied with ToString, so a DBNull column becomes an empty
                    // string. Bin_Value_1 goes through Convert.ToBoolean instead, which throws on
                    // DBNull, and a true/false value is then written as "1"/"0".
                    fva = new List<CLS_FieldValues>();

                    //Proveedor
                    fva.Add(new CLS_FieldValues("Proveedor", nRow["Proveedor"].ToString()));
                    //ProveedorPaper
                    fva.Add(new CLS_FieldValues("ProveedorPaper", nRow["ProveedorPaper"].ToString()));
                    //Remitente
                    fva.Add(new CLS_FieldValues("Remitente", nRow["Remitente"].ToString()));
                    //Destinatario
                    fva.Add(new CLS_FieldValues("Destinatario", nRow["Destinatario"].ToString()));
                    //DestinatarioCC
                    fva.Add(new CLS_FieldValues("DestinatarioCC", nRow["DestinatarioCC"].ToString()));
                    //Asunto
                    fva.Add(new CLS_FieldValues("Asunto", nRow["Asunto"].ToString()));
                    //Mensaje
                    fva.Add(new CLS_FieldValues("Mensaje", nRow["Mensaje"].ToString()));
                    //FechaEnvio
                    fva.Add(new CLS_FieldValues("FechaEnvio", nRow["FechaEnvio"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DataTime));
                    //EstatusEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_1", Convert.ToBoolean(nRow["Bin_Value_1"]) ? "1" : "0", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    //ErrorEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_2", nRow["Bin_Value_2"].ToString()));
                    //DoctoPago39
                    fva.Add(new CLS_FieldValues("Title", nRow["Title"].ToString()));

                    CLS_MAESTRA maestra = new CLS_MAESTRA();
                    maestra.ConnectionString = ConnectionString;

                    // Resolves the table only to confirm the book exists. The insert itself is
                    // keyed by BookName.
                    _TableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(_TableName))
                    {
                        // The row's own ID column is not part of the field list, so the stored Id
                        // is whatever InsertinBook assigns.
                        Id = Functions.InsertinBook(BookName, fva, null, ConnectionString);
                    }
                    else
                    {
                        return 0;
                    }
                }
                else
                {
                    return 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return Id;
        }

        /// <summary>
        /// Metodo que permite actualizar todos los campos de un registro determinado recibiendo como parámetro un objeto de tipo entidad
        /// </summary>
        /// <param name="PaperInfo">Descripción : Parámetro que recibe los datos que se van a actualizar.</param>
        /// <returns>Retorna el resultado de la actualización</returns>
        public int Update(EntityObjects.Paper.CLS_OutBoxPaper_Info PaperInfo)
        {
            // Assigned only on the UpdateinBook path. The other paths return early, so it is never
            // read unassigned.
            int Result;
            List<CLS_FieldValues> fva;
            try
            {
                // Returns int.MinValue rather than 0 for null input or a missing table, so these
                // failures stay distinct from a zero result from UpdateinBook.
                if (PaperInfo != null)
                {
                    // Every column is written, not just changed ones, so an entity loaded with
                    // DBNull defaults writes those defaults back. For example, an unset FechaEnvio
                    // is stored as DateTime.MinValue's text.
                    fva = new List<CLS_FieldValues>();

                    //Proveedor
                    fva.Add(new CLS_FieldValues("Proveedor", PaperInfo.RFCProveedorPaper));
                    //ProveedorPaper
                    fva.Add(new CLS_FieldValues("ProveedorPaper", PaperInfo.ProveedorPaper));
                    //Remitente
                    fva.Add(new CLS_FieldValues("Remitente", PaperInfo.Remitente));
                    //Destinatario
                    fva.Add(new CLS_FieldValues("Destinatario", PaperInfo.Destinatario));
                    //DestinatarioCC
                    fva.Add(new CLS_FieldValues("DestinatarioCC", PaperInfo.DestinatarioCC));
                    //Asunto
                    fva.Add(new CLS_FieldValues("Asunto", PaperInfo.Asunto));
                    //Mensaje
                    fva.Add(new CLS_FieldValues("Mensaje", PaperInfo.ContenidoMensaje));
                    //FechaEnvio
                    fva.Add(new CLS_FieldValues("FechaEnvio", PaperInfo.FechaEnvio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DataTime));
                    //EstatusEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_1", PaperInfo.EstatusEnvio ? "1" : "0", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    //ErrorEnvio
                    fva.Add(new CLS_FieldValues("Bin_Value_2", PaperInfo.ErrorEnvio));
                    //DoctoPago39
                    fva.Add(new CLS_FieldValues("Title", PaperInfo.DoctoPago39));

                    CLS_MAESTRA maestra = new CLS_MAESTRA();
                    maestra.ConnectionString = ConnectionString;

                    _TableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(_TableName))
                    {
                        // PaperInfo.Id selects the record to change. The method returns
                        // UpdateinBook's result unchanged.
                        Result = Functions.UpdateinBook(BookName, fva, null, PaperInfo.Id, ConnectionString);
                    }
                    else
                    {
                        return int.MinValue;
                    }
                }
                else
                {
                    return int.MinValue;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return Result;
        }

        /// <summary>
        /// Método que elimina un registro de la tabla, recibiendo como parámetro el Id primary key 
        /// de la tabla.
        /// </summary>
        /// <param name="id">Descripción: Parámetro que recibe el id del registro de la tabla.</param>
        /// <returns>Retorna el Id de la tabla eliminada</returns>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionString;

                // Resolves the table freshly, as every other method does, before issuing the
                // DELETE.
                _TableName = maestra.GetHeaderTableName(BookName);
                
                if (!string.IsNullOrEmpty(_TableName))
                {
                    // OUTPUT DELETED.ID makes the statement return the removed row's ID, which
                    // becomes the scalar. If no row matches and the helper yields null,
                    // Convert.ToInt32 turns that into 0.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("DELETE FROM [{0}] OUTPUT DELETED.ID as Id WHERE ID = {1}", _TableName, id), this.ConnectionString));
                }
                else
                {
                    // int.MinValue means the table could not be resolved, while 0 from the line
                    // above means no row was removed.
                    return int.MinValue;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Método que lee la información de la tabla de espera de envio de Correos.
        /// </summary>
        /// <returns>Retorna la información de la bandeja de espera de envío de correos.</returns>
        public DataTable CargarBandeja()
        {
            // Holds the query text. It is filled only when the table name resolves.
            string StrSql = string.Empty;
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionString;

                _TableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(_TableName))
                {
                    // Selects the pending rows, those whose Bin_Value_1 (read back as
                    // EstatusEnvio) is '0', ordered by FechaEnvio so the oldest scheduled message
                    // comes first.
                    StrSql = string.Format("SELECT * FROM [{0}] WHERE Bin_Value_1 = '0' ORDER BY FechaEnvio", _TableName);
                }
                return SqlHelper.ExecuteDatatable(StrSql, this.ConnectionString);
            }
            catch (Exception)
            {
                // Any failure returns null without rethrowing. Unlike the other methods, callers
                // must test for null rather than catch.
                return null;
            }
        }

        /// <summary>
        /// Fills BODY from Mensaje for every row in the table whose BODY is null and leaves
        /// existing BODY values unchanged. It returns nothing, and errors are rethrown with only
        /// their message.
        /// </summary>
        public void ActualizarBodyBandeja()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionString;

                _TableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(_TableName))
                {
                    // The table is aliased so ISNULL reads the row's current BODY. Mensaje is
                    // unqualified and resolves to the same row, so a row with BODY null and
                    // Mensaje "Hola" ends with BODY "Hola".
                    SqlHelper.ExecuteNonQuery(string.Format("UPDATE [{0}] SET BODY = ISNULL(mail_boxIPaper.BODY, Mensaje) FROM [{0}] AS mail_boxIPaper WITH(NOLOCK)", _TableName), this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Método que lee el cuerpo del mensaje de correo para la ventana de Outbox
        /// </summary>
        /// <returns>Retorna el cuerpo del mensaje de correo en un datatable</returns>
        public DataTable CargarBodyMensaje(int ID)
        {
            // Starts as an empty DataTable, so an unresolved table returns a table with no rows
            // instead of null.
            System.Data.DataTable dtBodyMessage = new System.Data.DataTable();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA();
                maestra.ConnectionString = ConnectionString;

                _TableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(_TableName))
                {
                    // Reads only the BODY column for one record, and WITH(NOLOCK) reads without
                    // waiting on other transactions' locks. The integer ID is formatted directly
                    // into the filter.
                    dtBodyMessage = SqlHelper.ExecuteDatatable(string.Format("SELECT BODY FROM [{0}] WITH(NOLOCK) WHERE ID = {1}", _TableName, ID), this.ConnectionString);
                }
                return dtBodyMessage;
            }
            catch (Exception)
            {
                // Any failure returns null. Callers therefore see three outcomes: rows, an empty
                // table, or null.
                return null;
            }
        }

        #endregion
    }
}
