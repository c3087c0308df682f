/*
 * Keeps a log of imported files as a header/detail book: each header row holds a file name, import
 * date, user, processed flag and error text, and its detail rows share the header's id. Most
 * database methods first ask CLS_MAESTRA, pointed at this object's connection string, for the
 * physical table name, and skip the query when that name comes back empty. Reading a header row
 * through GetEntityObject(DataRow) also loads its details through GetDetalle, which maps each row
 * with GetDetalEntityObject. Writes hand Functions.InsertinBook/UpdateinBook one field/value/type
 * list for the header plus one list per detail line. ConnectionString and HeaderTableName are
 * instance state that every call reads or overwrites.
 */
using System;
using System.Collections.Generic;
using System.Data;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    using m_FielBitacoraPaper = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_BitacoraPaper_Info.FielNames;
    using m_FielBitacoraPaperDET = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_BitacoraPaperDet_Info.FielNames;
    /// <summary>
    /// Data access for the header/detail log. Read failures mostly come back as null or 0, while
    /// Insert and Update rethrow.
    /// </summary>
    public class CLS_BitacoraPaper_DAL
    {
        #region "Attributes"

        #region "Constantes

        /// <summary>
        /// Public book names. The methods below pass "BitacoraPaper" and "BitacoraPaperDet" as
        /// literals instead of these constants, so renaming a book means changing both places.
        /// </summary>
        public const string BookName = "BitacoraPaper";
        public const string BookDetailName = "BitacoraPaperDET";

        #endregion

        private string connectionString;
        /// <summary>
        /// Overwritten by nearly every method with the name it just resolved. After GetDetalle it
        /// holds the detail table's name, not the header's, so its value only reflects the latest
        /// call.
        /// </summary>
        private string HeaderTableName = string.Empty;

        #endregion

        #region "Propiedades"

        public string ConnectionString
        {
            get { return connectionString;  }
            set { connectionString = value;  }
        }

        #endregion

        #region "Constructor"

        /// <summary>
        /// If CONFIG.SystemConnectionString is null or empty, ConnectionString stays null until a
        /// caller sets the property. Every query depends on it being set first.
        /// </summary>
        public CLS_BitacoraPaper_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region "Methods"

        /// <summary>
        /// Maps one header row onto a new entity. A DBNull column leaves that property at its
        /// default. Reading a row triggers one more query for its details.
        /// </summary>
        public CLS_BitacoraPaper_Info GetEntityObject(DataRow row)
        {
            CLS_BitacoraPaper_Info Item = new CLS_BitacoraPaper_Info();
            try
            {
                if (row[m_FielBitacoraPaper.Id] != DBNull.Value)
                {
                    Item.Id = Convert.ToInt32(row[m_FielBitacoraPaper.Id]);
                }

                if (row[m_FielBitacoraPaper.FileName] != DBNull.Value)
                {
                    Item.FileName = row[m_FielBitacoraPaper.FileName].ToString();
                }

                // A non-null date that prints as blank text becomes DateTime.MinValue, not a parse
                // error. Any other text goes through Convert.ToDateTime.
                if (row[m_FielBitacoraPaper.FechaImportacion] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row[m_FielBitacoraPaper.FechaImportacion].ToString()))
                    {
                        Item.FechaImportacion = Convert.ToDateTime(row[m_FielBitacoraPaper.FechaImportacion]);
                    }
                    else
                    {
                        Item.FechaImportacion = DateTime.MinValue;
                    }
                }
                
                if (row[m_FielBitacoraPaper.UsuarioPaper] != DBNull.Value)
                {
                    Item.UsuarioPaper = row[m_FielBitacoraPaper.UsuarioPaper].ToString();
                }

                // The value is turned into text before Convert.ToBoolean, which accepts
                // "True"/"False" in any letter case, such as a bool column's ToString output.
                if (row[m_FielBitacoraPaper.Procesado] != DBNull.Value)
                {
                    Item.Procesado = Convert.ToBoolean(row[m_FielBitacoraPaper.Procesado].ToString());
                }

                if (row[m_FielBitacoraPaper.ErrorImportacion] != DBNull.Value)
                {
                    Item.ErrorImportacion = row[m_FielBitacoraPaper.ErrorImportacion].ToString();
                }

                // Details are fetched only when the row has an id. Otherwise Detalles keeps
                // whatever the entity's constructor gave it.
                if (row[m_FielBitacoraPaper.Id] != DBNull.Value)
                {
                    Item.Detalles = GetDetalle(Item.Id);
                }

                return Item;
            }
            catch (Exception Exceptions)
            {
                // Rewraps any failure as a plain Exception that carries only the message, so
                // callers lose the original exception type and stack.
                throw new Exception(Exceptions.Message);
            }
        }

        /// <summary>
        /// Loads one header by id, with its details, through the DataRow overload. It returns null
        /// when the table name is empty, when no row matches, or when anything throws, because the
        /// catch swallows it.
        /// </summary>
        public CLS_BitacoraPaper_Info GetEntityObject(int Id)
        {
            DataTable mtbPreview;

            try
            {
                CLS_MAESTRA mMaestro = new CLS_MAESTRA();

                mMaestro.ConnectionString = ConnectionString;
                HeaderTableName = mMaestro.GetHeaderTableName("BitacoraPaper");

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Id is an int, so only digits (and a minus sign) are formatted into the SQL
                    // text. If several rows matched, only the first would be used.
                    mtbPreview = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE id = {1}", HeaderTableName, Id), ConnectionString);
                    if (mtbPreview != null && mtbPreview.Rows.Count > 0)
                    {
                        return GetEntityObject(mtbPreview.Rows[0]);
                    }
                }
            }
            catch (Exception exp)
            {
            }

            return null;
        }

        /// <summary>
        /// Builds the header field list and one field list per detail, then inserts through
        /// Functions.InsertinBook under the book name. It returns that call's result, or 0 when
        /// EntityObject is null or the table lookup is empty. Exceptions are rethrown with only
        /// their message.
        /// </summary>
        public int Insert(CLS_BitacoraPaper_Info EntityObject)
        {
            List<CLS_FieldValues> Values;
            List<List<CLS_FieldValues>> ValuesDetails;
            int mRetorno;
            CLS_MAESTRA Maestro;
            try
            {
                if (EntityObject != null)
                {
                    Values = new List<CLS_FieldValues>();
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.FileName, EntityObject.FileName, ModEnums.FieldType.AsString));
                    // DateTime.ToString() with no format, so the text follows the current
                    // culture's default date/time pattern.
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.FechaImportacion, EntityObject.FechaImportacion.ToString(), ModEnums.FieldType.AsDate));
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.UsuarioPaper, EntityObject.UsuarioPaper, ModEnums.FieldType.AsString));
                    // Booleans are stored as numeric text, for example Procesado = true gives "1"
                    // and false gives "0".
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.Procesado, ((EntityObject.Procesado) ? 1 : 0).ToString(), ModEnums.FieldType.AsNumeric));
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.ErrorImportacion, EntityObject.ErrorImportacion, ModEnums.FieldType.AsString));

                    ValuesDetails = new List<List<CLS_FieldValues>>();
                    if (EntityObject.Detalles != null)
                    {
                        foreach (CLS_BitacoraPaperDet_Info Items in EntityObject.Detalles)
                        {
                            // Each detail becomes its own list, so the outer list keeps the same
                            // order as Detalles.
                            List<CLS_FieldValues> Val = new List<CLS_FieldValues>();

                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Linea, Items.Linea.ToString(), ModEnums.FieldType.AsNumeric));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Origen, Items.Origen, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.CfdiUUID, Items.CfdiUUID, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Importado, ((Items.Importado) ? 1 : 0).ToString(), ModEnums.FieldType.AsNumeric));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.ErrorPaper, Items.ErrorPaper, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.PaymentNumRegistroSAP, Items.PaymentNumRegistroSAP, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.CFDINumRegistroSAP, Items.CFDINumRegistroSAP, ModEnums.FieldType.AsString));

                            ValuesDetails.Add(Val);
                        }
                    }
                    else
                    {
                        // A null Detalles sends null to the insert, while an empty Detalles sends
                        // an empty list. The two cases reach InsertinBook differently.
                        ValuesDetails = null;
                    }

                    Maestro = new CLS_MAESTRA();
                    Maestro.ConnectionString = ConnectionString;
                    // The resolved name only decides whether to proceed. InsertinBook receives the
                    // book name, not the table name.
                    HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        mRetorno = Functions.InsertinBook("BitacoraPaper", Values, ValuesDetails, ConnectionString); ;
                        return mRetorno;
                    }
                }
            }
            catch (Exception Exceptions)
            {
                throw new Exception(Exceptions.Message);
            }
            return 0;
        }

        /// <summary>
        /// Mirrors Insert but passes EntityObject.Id to Functions.UpdateinBook so the existing book
        /// entry is the one written. It returns that call's result, or 0 when the entity is null or
        /// the lookup is empty.
        /// </summary>
        public int Update(CLS_BitacoraPaper_Info EntityObject)
        {
            List<CLS_FieldValues> Values;
            List<List<CLS_FieldValues>> ValuesDetails;
            int mRetorno;
            CLS_MAESTRA Maestro;
            try
            {
                if (EntityObject != null)
                {
                    Values = new List<CLS_FieldValues>();
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.FileName, EntityObject.FileName, ModEnums.FieldType.AsString));
                    // Same culture-dependent date text as in Insert.
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.FechaImportacion, EntityObject.FechaImportacion.ToString(), ModEnums.FieldType.AsDate));
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.UsuarioPaper, EntityObject.UsuarioPaper, ModEnums.FieldType.AsString));
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.Procesado, ((EntityObject.Procesado) ? 1 : 0).ToString(), ModEnums.FieldType.AsNumeric));
                    Values.Add(new CLS_FieldValues(m_FielBitacoraPaper.ErrorImportacion, EntityObject.ErrorImportacion, ModEnums.FieldType.AsString));

                    ValuesDetails = new List<List<CLS_FieldValues>>();
                    if (EntityObject.Detalles != null)
                    {
                        foreach (CLS_BitacoraPaperDet_Info Items in EntityObject.Detalles)
                        {
                            // One field list per detail line, in Detalles order, with booleans
                            // written as "1"/"0".
                            List<CLS_FieldValues> Val = new List<CLS_FieldValues>();

                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Linea, Items.Linea.ToString(), ModEnums.FieldType.AsNumeric));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Origen, Items.Origen, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Origen, Items.Origen, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.CfdiUUID, Items.CfdiUUID, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.Importado, ((Items.Importado) ? 1 : 0).ToString(), ModEnums.FieldType.AsNumeric));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.ErrorPaper, Items.ErrorPaper, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.PaymentNumRegistroSAP, Items.PaymentNumRegistroSAP, ModEnums.FieldType.AsString));
                            Val.Add(new CLS_FieldValues(m_FielBitacoraPaperDET.CFDINumRegistroSAP, Items.CFDINumRegistroSAP, ModEnums.FieldType.AsString));

                            ValuesDetails.Add(Val);
                        }
                    }
                    else
                    {
                        // As in Insert, a null Detalles reaches UpdateinBook as null rather than
                        // as an empty list.
                        ValuesDetails = null;
                    }

                    Maestro = new CLS_MAESTRA();
                    Maestro.ConnectionString = ConnectionString;
                    HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        mRetorno = Functions.UpdateinBook("BitacoraPaper", Values, ValuesDetails, EntityObject.Id, ConnectionString);
                        return mRetorno;
                    }
                }
            }
            catch (Exception Exceptions)
            {
                throw new Exception(Exceptions.Message);
            }
            return 0;
        }

        /// <summary>
        /// Deletes the header row with the given id from the resolved header table.
        /// </summary>
        public int Delete(int Id)
        {
            try
            {
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;
                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The scalar result goes through Convert.ToInt32, which turns a null object
                    // into 0. Any exception is swallowed and also yields 0, so the return value
                    // cannot distinguish success from failure.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE Id = {1} ;", HeaderTableName, Id), ConnectionString));
                }
            }
            catch (Exception exp)
            {
            }

            return 0;
        }

        /// <summary>
        /// Counts header rows whose FileName equals the argument exactly. A null name is treated as
        /// the empty string. A result of 0 means no match, an empty table lookup, or a swallowed
        /// error.
        /// </summary>
        public int ValidarArchivo(string FileName)
        {
            try
            {
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;
                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Single quotes are doubled before being embedded, for example O'Hara.txt
                    // becomes 'O''Hara.txt' inside the SQL literal.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT COUNT(*) FROM {0} WHERE FileName = '{1}'", HeaderTableName, (FileName ?? string.Empty).Replace("'", "''")), ConnectionString));
                }
            }
            catch (Exception exp)
            {
            }

            return 0;
        }

        /// <summary>
        /// Lists header rows whose FileName starts with the argument. Each row carries a readable
        /// processed status, and the date column is renamed DATE. A null or empty argument becomes
        /// LIKE '%', which matches every non-null FileName.
        /// </summary>
        public DataTable CargarBitacora(string FileName)
        {
            try
            {
                string TabDetails = string.Empty;
                int Bookid = 0;
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;

                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");
                // The detail table is found by way of the header book's id. Both lookups run even
                // when the header name turns out empty.
                Bookid = Maestro.GetBookIdbyTableName("BitacoraPaper");
                TabDetails = Maestro.GetDetailTableName(Bookid);
               

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The left join is against DISTINCT detail ids, so each header appears once
                    // even when it has many detail lines. Only header columns are selected.
                    // Procesado values of 1 or more read as 'Importado', anything else as 'No
                    // Importado'. Only quotes are escaped, so % or _ in FileName still act as LIKE
                    // wildcards.
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT A.ID, A.FileName, A.[FECHAIMPORTACION] DATE, A.UsuarioPaper, CASE WHEN A.Procesado >= 1 THEN 'Importado' ELSE 'No Importado' END AS Procesado , A.ErrorImportacion FROM {0} A LEFT JOIN (SELECT DISTINCT ID FROM {1}) B ON A.ID = B.ID WHERE A.FileName LIKE '{2}%'", HeaderTableName, TabDetails, (FileName ?? string.Empty).Replace("'", "''")), ConnectionString);

                }
            }
            catch
            {
            }

            return null;
        }

       
        /// <summary>
        /// Same columns and status text as the filtered overload, but over every header row with no
        /// join. It returns null on an empty lookup or any error.
        /// </summary>
        public DataTable CargarBitacora()
        {
            try
            {
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;
                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");
                   

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT ID, FileName, [FECHAIMPORTACION] DATE, UsuarioPaper, CASE WHEN Procesado >= 1 THEN 'Importado' ELSE 'No Importado' END AS Procesado, ErrorImportacion FROM {0}", HeaderTableName), ConnectionString);

                }
            }
            catch
            {
            }

            return null;
        }



        /// <summary>
        /// Returns the detail rows whose id equals the header id, mapped one by one. It returns
        /// null, never an empty list, when no rows match or when anything throws.
        /// </summary>
        public List<CLS_BitacoraPaperDet_Info> GetDetalle(int Id)
        {

            string strTabDET = string.Empty;
            DataTable dt;
            
            try
            {
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;
                // Resolves the detail book's table into the shared HeaderTableName field,
                // replacing the header name left by earlier calls.
                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaperDet");
                
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    strTabDET = string.Format("SELECT * FROM {0} WHERE id = {1}", HeaderTableName, Id);
                }

                // This runs even when the lookup was empty, in which case the query text is the
                // empty string. Whatever ExecuteDatatable does with that decides the result.
                dt = SqlHelper.ExecuteDatatable(strTabDET, ConnectionString);

                if (dt != null && dt.Rows.Count > 0)
                {
                    List<CLS_BitacoraPaperDet_Info> Detalles = new List<CLS_BitacoraPaperDet_Info>();

                    // Rows stay in the order the query returns them, since there is no ORDER BY.
                    // An entry is null wherever GetDetalEntityObject failed on a row.
                    foreach (DataRow datRow in dt.Rows)
                    {
                        Detalles.Add(GetDetalEntityObject(datRow));
                    }

                    return Detalles;
                }
            }
            catch { }



            return null;

           
        }


        /// <summary>
        /// Maps one detail row. DBNull columns keep their defaults, and any exception makes it
        /// return null instead of throwing.
        /// </summary>
        public CLS_BitacoraPaperDet_Info GetDetalEntityObject(DataRow Row)
        {
            try
            {

                CLS_BitacoraPaperDet_Info Item = new CLS_BitacoraPaperDet_Info();

                // The id column is read through the header's field-name constant, so the detail
                // table must have a column with that same name.
                if (Row[m_FielBitacoraPaper.Id] != DBNull.Value)
                {
                    Item.Id = Convert.ToInt32(Row[m_FielBitacoraPaper.Id]);
                }

                if (Row[m_FielBitacoraPaperDET.Linea] != DBNull.Value)
                {
                    Item.Linea = Convert.ToInt32(Row[m_FielBitacoraPaperDET.Linea]);
                }

                if (Row[m_FielBitacoraPaperDET.Origen] != DBNull.Value)
                {
                    Item.Origen = Row[m_FielBitacoraPaperDET.Origen].ToString();
                }
                
                if (Row[m_FielBitacoraPaperDET.CfdiUUID] != DBNull.Value)
                {
                    Item.CfdiUUID = Row[m_FielBitacoraPaperDET.CfdiUUID].ToString();
                }

                // Converted through its text, like Procesado: "True"/"False" text is accepted.
                if (Row[m_FielBitacoraPaperDET.Importado] != DBNull.Value)
                {
                    Item.Importado = Convert.ToBoolean(Row[m_FielBitacoraPaperDET.Importado].ToString());
                }

                if (Row[m_FielBitacoraPaperDET.ErrorPaper] != DBNull.Value)
                {
                    Item.ErrorPaper = Row[m_FielBitacoraPaperDET.ErrorPaper].ToString();
                }

                if (Row[m_FielBitacoraPaperDET.CFDINumRegistroSAP] != DBNull.Value)
                {
                    Item.CFDINumRegistroSAP = Row[m_FielBitacoraPaperDET.CFDINumRegistroSAP].ToString();
                }

                if (Row[m_FielBitacoraPaperDET.PaymentNumRegistroSAP] != DBNull.Value)
                {
                    Item.PaymentNumRegistroSAP = Row[m_FielBitacoraPaperDET.PaymentNumRegistroSAP].ToString();
                }

                return Item;
            }
            catch { }

            return null;
        }


        /// <summary>
        /// Returns every column of the detail rows for one header id, as a raw table for display.
        /// It returns null on any error.
        /// </summary>
        public DataTable CargarDetallesBitacora(int id)
        {
            try
            {
                string TabDetails = string.Empty;
                int Bookid = 0;
                CLS_MAESTRA Maestro = new CLS_MAESTRA();
                Maestro.ConnectionString = ConnectionString;

                HeaderTableName = Maestro.GetHeaderTableName("BitacoraPaper");
                Bookid = Maestro.GetBookIdbyTableName("BitacoraPaper");
                // The detail table name comes from the header book's id. The gate below checks the
                // header name, not this detail name.
                TabDetails = Maestro.GetDetailTableName(Bookid);


                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE ID = {1}", TabDetails, id), ConnectionString);

                }
            }
            catch {
                return null;
            }

            return null;
        }

        #endregion
    }
}
