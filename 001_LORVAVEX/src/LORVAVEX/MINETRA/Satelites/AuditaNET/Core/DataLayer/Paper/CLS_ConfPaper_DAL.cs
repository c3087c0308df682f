/*
 * Reads and writes one configuration record made of folder paths, weekday flags, a scheduled time,
 * an interval and two error margins, stored in the book named by BookName. Reads go through
 * GetGeneralConfigInfo, which queries with CONFIG.SystemConnectionString and maps the first row
 * through GetDataRow. IsGeneralConfigEmpty, Delete, Update and Insert first ask CLS_MAESTRA for
 * the book's header table name using the instance ConnectionString. They do nothing and return a
 * default when that name is empty. Update and Insert build the same ordered list of field values,
 * which Functions then writes to the book.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
#endregion
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// An instance holds no record data, only the connection string and the last header table name
    /// looked up.
    /// </summary>
    public class CLS_ConfPaper_DAL
    {
        #region Constantes
        /// <summary>Nombre del libro</summary>
        public const string BookName = "Config_Paper";
        #endregion
        /// <summary>
        /// Set by the constructor when the system connection string is non-empty, otherwise null
        /// until a caller assigns ConnectionString.
        /// </summary>
        private string _SqlConnectionString;
        /// <summary>
        /// Overwritten by each of the four lookup methods, so it holds the table name from the most
        /// recent call, not a fixed value.
        /// </summary>
        private string _TablaMaestra = string.Empty;

        #region Constructores
        public CLS_ConfPaper_DAL()
        {
            // If the system connection string is null or empty, the backing field stays null.
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }
        #endregion

        #region Propiedades Públicas
        public string ConnectionString { get { return _SqlConnectionString; } set { _SqlConnectionString = value; } }

        /// <summary>
        /// Returns the mapped first row, or null when the query yields no table or no rows; any
        /// rows after the first are ignored.
        /// </summary>
        public CLS_ConfPaper_Info GetGeneralConfigInfo()
        {            
            // This query uses CONFIG.SystemConnectionString directly rather than the instance
            // ConnectionString, so reassigning ConnectionString does not change where this read
            // goes.
            DataTable dtLetterInfo=SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996605572), StringLookup.wk(996442011), StringLookup.wk(996412149)/*Config_Paper*/), CONFIG.SystemConnectionString);

            if (dtLetterInfo != null && dtLetterInfo.Rows.Count > 0)
            {
                return GetDataRow(dtLetterInfo.Rows[0]);
            }
            return null;
        }

        /// <summary>
        /// Maps one row to CLS_ConfPaper_Info, using the same column keys that Update and Insert
        /// write.
        /// </summary>
        private CLS_ConfPaper_Info GetDataRow(DataRow row)
        {
            if (row != null)
            {
                // Id and IntervalTask have no DBNull fallback, so the row must carry values for
                // them. A DBNull text column becomes an empty string through DBNull.ToString. A
                // null weekday flag becomes false, a null margin becomes 0, and a null scheduled
                // time becomes the current local time when the row is read.
                return new CLS_ConfPaper_Info()
                            {
                               Id = Convert.ToInt32(row[StringLookup.wk(996442011)]),
                               DirectorioSAP=row[StringLookup.wk(996502651)].ToString(),
                               DirectorioB2B=row[StringLookup.wk(996502998)].ToString(),
                               DirectorioProcesados=row[StringLookup.wk(996502875)].ToString(),
                               DirectorioErrores=row[StringLookup.wk(996503253)].ToString(),
                               TodoslosDias=row[StringLookup.wk(996503208)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503208)]),
                               Lunes=row[StringLookup.wk(996503048)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503048)]),
                               Martes=row[StringLookup.wk(996503100)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503100)]),
                               Miercoles=row[StringLookup.wk(996503533)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503533)]),
                               Jueves=row[StringLookup.wk(996503379)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503379)]),
                               Viernes=row[StringLookup.wk(996503300)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996503300)]),
                               Sabado=row[StringLookup.wk(996501747)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996501747)]),
                               Domingo=row[StringLookup.wk(996501520)]==DBNull.Value?false: Convert.ToBoolean(row[StringLookup.wk(996501520)]),
                               HoraProgramada=row[StringLookup.wk(996501996)]==DBNull.Value?DateTime.Now: Convert.ToDateTime(row[StringLookup.wk(996501996)]),
                               IntervalTask= Convert.ToInt32(row[StringLookup.wk(996501866)]),
                               DirectorioProcesadosB2B=row[StringLookup.wk(996502175)].ToString(),
                               DirectorioErroresB2B=row[StringLookup.wk(996502027)].ToString(),
                               MargenError=row[StringLookup.wk(996502400)]==DBNull.Value?0: Convert.ToDecimal(row[StringLookup.wk(996502400)]),
                               MargenErrorDocto = row[StringLookup.wk(996504790)] == DBNull.Value ? 0 : Convert.ToDecimal(row[StringLookup.wk(996504790)]),
                            };
            }
            // Reached only when row is null; GetGeneralConfigInfo never passes null, because it
            // checks the row count first.
            throw (new ArgumentNullException(StringLookup.wk(996598688)));
        }

        /// <summary>
        /// Returns false only when the header table exists and the query returns at least one row.
        /// A missing table name and an empty result both give true.
        /// </summary>
        public bool IsGeneralConfigEmpty()
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                // The table name comes from CLS_MAESTRA keyed by BookName, so the name can differ
                // between databases.
                this._TablaMaestra = objMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(_TablaMaestra))
                {
                    // The resolved table name is inserted into the query text through
                    // string.Format; the query takes no parameters.
                    DataTable dtLetterInfo = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996604356), _TablaMaestra), ConnectionString);
                    if (dtLetterInfo != null && dtLetterInfo.Rows.Count > 0)
                        return false;
                    return true;
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception carrying only the original message, not the
                // original exception type or its inner exception.
                throw new Exception(ex.Message);
            }
            return true;
        }
        #endregion

        /// <summary>
        /// Returns the scalar produced by the delete query for the given Id, or 0 when no header
        /// table name is found.
        /// </summary>
        public int Delete(int Id)
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                this._TablaMaestra = objMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(_TablaMaestra))
                {
                    var obj = SqlHelper.ExecuteScalar(string.Format(StringLookup.wk(996604314), _TablaMaestra, Id), ConnectionString);
                    // The unboxing cast needs the scalar to be a boxed int. A null or other type
                    // throws here, and the catch block rethrows it as a plain Exception.
                    return (int)obj;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached only when the table name is empty, so 0 here also means the lookup found no
            // table.
            return 0;
        }

        #region Metodos Publicos DataBase
        /// <summary>
        /// Writes every field of the given object to the record whose key is GeneralConfigInfo.Id.
        /// Returns 0 without touching the database when the argument is null or no header table
        /// name is found.
        /// </summary>
        public int Update(CLS_ConfPaper_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {
                    // The field order and column keys match Insert and GetDataRow; a new column
                    // must be added in all three places.
                    List<CLS_FieldValues> flist = new List<CLS_FieldValues>();
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502651), GeneralConfigInfo.DirectorioSAP, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502998), GeneralConfigInfo.DirectorioB2B, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502875), GeneralConfigInfo.DirectorioProcesados, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503253), GeneralConfigInfo.DirectorioErrores, ModEnums.FieldType.strTipo));
                    // Booleans are stored as the text "1" or "0" tagged as integers, for example
                    // Lunes true gives "1", and GetDataRow reads them back with Convert.ToBoolean.
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503208), (GeneralConfigInfo.TodoslosDias? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503048), (GeneralConfigInfo.Lunes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503100), (GeneralConfigInfo.Martes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503533), (GeneralConfigInfo.Miercoles? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503379), (GeneralConfigInfo.Jueves? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503300), (GeneralConfigInfo.Viernes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501747), (GeneralConfigInfo.Sabado? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501520), (GeneralConfigInfo.Domingo? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    // DateTime.ToString uses the current culture, so the text passed on depends on
                    // the thread culture at the time of the call.
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501996), GeneralConfigInfo.HoraProgramada.ToString(), ModEnums.FieldType.dtmFecha));
                    // IntervalTask is an int but is tagged as a decimal quantity, while GetDataRow
                    // reads it back with Convert.ToInt32.
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501866), GeneralConfigInfo.IntervalTask.ToString(), ModEnums.FieldType.dblCantidad));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502175), GeneralConfigInfo.DirectorioProcesadosB2B, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502027), GeneralConfigInfo.DirectorioErroresB2B, ModEnums.FieldType.strTipo));
                    // Decimal.ToString also follows the current culture, so a margin of 2.5
                    // becomes "2,5" where the decimal separator is a comma.
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502400), GeneralConfigInfo.MargenError.ToString(), ModEnums.FieldType.dblCantidad));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996504790), GeneralConfigInfo.MargenErrorDocto.ToString(), ModEnums.FieldType.dblCantidad));
                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                    this._TablaMaestra = objMaestra.GetHeaderTableName(BookName);
                    // The table name is only checked here; Functions receives BookName, not
                    // _TablaMaestra.
                    if (!string.IsNullOrEmpty(_TablaMaestra))
                        return Functions.UpdateinBook(BookName, flist, null, GeneralConfigInfo.Id, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Returned both for a null argument and for an empty table name, so callers cannot
            // tell these cases apart.
            return 0;
        }

        /// <summary>
        /// Builds the same field list as Update but passes no Id, so the book assigns the key;
        /// returns 0 on a null argument or a missing table name.
        /// </summary>
        public int Insert(CLS_ConfPaper_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {
                    List<CLS_FieldValues> flist = new List<CLS_FieldValues>();
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502651), GeneralConfigInfo.DirectorioSAP, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502998), GeneralConfigInfo.DirectorioB2B, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502875), GeneralConfigInfo.DirectorioProcesados, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503253), GeneralConfigInfo.DirectorioErrores, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503208), (GeneralConfigInfo.TodoslosDias? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503048), (GeneralConfigInfo.Lunes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503100), (GeneralConfigInfo.Martes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503533), (GeneralConfigInfo.Miercoles? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503379), (GeneralConfigInfo.Jueves? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996503300), (GeneralConfigInfo.Viernes? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501747), (GeneralConfigInfo.Sabado? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501520), (GeneralConfigInfo.Domingo? 1:0).ToString(), ModEnums.FieldType.intTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501996), GeneralConfigInfo.HoraProgramada.ToString(), ModEnums.FieldType.dtmFecha));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996501866), GeneralConfigInfo.IntervalTask.ToString(), ModEnums.FieldType.dblCantidad));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502175), GeneralConfigInfo.DirectorioProcesadosB2B, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502027), GeneralConfigInfo.DirectorioErroresB2B, ModEnums.FieldType.strTipo));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996502400), GeneralConfigInfo.MargenError.ToString(), ModEnums.FieldType.dblCantidad));
                    flist.Add(new CLS_FieldValues(StringLookup.wk(996504790), GeneralConfigInfo.MargenErrorDocto.ToString(), ModEnums.FieldType.dblCantidad));
                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                    this._TablaMaestra = objMaestra.GetHeaderTableName(BookName);
                    // InsertinBook receives null in the same position where Update also passes
                    // null.
                    if (!string.IsNullOrEmpty(_TablaMaestra))
                        return Functions.InsertinBook(BookName, flist, null, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // As in Update, 0 covers both the null-argument case and the missing-table case.
            return 0;
        }
        #endregion
    }
}
