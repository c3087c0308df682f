/*
 * Reads and maintains user/series entries in book "351", using its header table only.
 * GetUserSeries and DeleteUserSerie compose SQL text directly, filtering on column [039] with
 * quotes escaped by EscapeSqlValue. InsertUserSerie and UpdateUserSerie instead pass column/value
 * pairs to Functions. The connection string is taken from the global configuration at construction
 * and can be replaced through SetConnectionString before any call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones;

internal sealed class UserSerieRepository
{
    private string _ConnectionString;

    /// <summary>
    /// Leaves the connection string null when the global setting is empty; later calls then pass
    /// null along.
    /// </summary>
    public UserSerieRepository()
    {
        //Asignamos la cadena de conexión
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
    }

    public string GetConnectionString()
    {
        return this._ConnectionString;
    }

    public void SetConnectionString(string value)
    {
        this._ConnectionString = value;
    }

    /// <summary>
    /// Doubles each single quote so the value fits inside a quoted SQL literal, e.g. "A'B" becomes
    /// "A''B"; null is returned as null.
    /// </summary>
    private static string EscapeSqlValue(string value)
    {
        return value == null ? value : value.Replace("'", "''");
    }

    /// <summary>
    /// Returns one CLS_UserSerieInfo per row whose [039] equals keyFilter, or an empty list when
    /// nothing matches. string.Format writes a null keyFilter as an empty string, so the query then
    /// matches rows whose [039] is ''.
    /// </summary>
    public List<CLS_UserSerieInfo> GetUserSeries(string keyFilter)
    {
        CLS_UserSerieInfo _UserSerieInfo;
        DataTable dtableResult;
        List<CLS_UserSerieInfo> resultFunc = new List<CLS_UserSerieInfo>();
        try
        {
            //Obtiene el nombre de la tabla de encabezados del libro de usuarios autorizados.
            CLS_MAESTRA LIB_MAESTRA = new CLS_MAESTRA();
            // Gives the table lookup the same connection string the query below uses.
            LIB_MAESTRA.ConnectionString = GetConnectionString();
            string headerTable = LIB_MAESTRA.GetHeaderTableName("351");

            //Validar si el nombre de la tabla es válido.
            if (string.IsNullOrEmpty(headerTable))
            {
                // Caught below and rethrown, so the caller sees this message as is.
                throw new Exception("No se localizó la tabla de usuarios autorizados.");
            }

            //Obtiene los registros de la tabla de usuarios autorizados.
            dtableResult = SqlHelper.ExecuteDatatable(string.Format(@"SELECT [Id], [251], [739] FROM {0} WHERE [039] = '{1}'", headerTable, EscapeSqlValue(keyFilter)), GetConnectionString());

            //Si se obtuvieron los registros entonces iteramos para generar la respuesta.
            if (dtableResult != null)
            {
                if (dtableResult.Rows.Count > 0)
                {
                    foreach (DataRow item in dtableResult.Rows)
                    {
                        _UserSerieInfo = new CLS_UserSerieInfo();
                        _UserSerieInfo.Id = Convert.ToInt32(item["Id"]);
                        // A null column leaves Usuario or Serie at its default value instead of
                        // being converted.
                        if (item["251"] != DBNull.Value)
                            _UserSerieInfo.Usuario = item["251"].ToString(); ;
                        if (item["739"] != DBNull.Value)
                            _UserSerieInfo.Serie = item["739"].ToString(); ;

                        resultFunc.Add(_UserSerieInfo);
                    }
                }
            }

            return resultFunc;
        }
        catch (Exception exExec)
        {
            throw exExec;
        }
    }

    /// <summary>
    /// Deletes every header row of book "351" whose [039] equals GroupBycompany and returns what
    /// SqlHelper.ExecuteNonQuery reports. An empty key throws, and that exception is caught below
    /// and rewrapped like any other failure.
    /// </summary>
    public int DeleteUserSerie(string GroupBycompany) {
        try {
            if (!string.IsNullOrEmpty(GroupBycompany)) {
                CLS_MAESTRA LIB_MAESTRA = new CLS_MAESTRA();
                LIB_MAESTRA.ConnectionString = GetConnectionString();

                //Obtiene el nombre de la tabla de encabezados del libro de usuarios autorizados.
                string headerTable = Functions.GetHeaderTableName("351");

                //Eliminar la cabecera.
                return SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0} WHERE [039] = '{1}'", headerTable, EscapeSqlValue(GroupBycompany)), GetConnectionString());
            } else {
                throw new Exception("No se especificó la llave de filtro para el catálogo a eliminar.");
            }
        } catch (Exception ex) {
            // Each failure is written to the console, then rethrown with its message embedded; an
            // empty key, for example, yields the prefix followed by [No se especificó la llave de
            // filtro...].
            string errMsg = string.Format(@"No fue posible procesar la solicítud. El error presentado es: [{0}]", ex.Message);
            Console.WriteLine(errMsg);
            throw new Exception(errMsg);
        }
    }

    /// <summary>
    /// Writes Usuario to [251] and Serie to [739], the columns GetUserSeries reads back; [039] is
    /// not set here, and null is passed as the detail list.
    /// </summary>
    public int InsertUserSerie(CLS_UserSerieInfo _UserSerieInfo) {
        try {
            if (_UserSerieInfo != null) {
                List<CLS_FieldValues> _headerInfo = new List<CLS_FieldValues>();
                _headerInfo.Add(new CLS_FieldValues("[251]", _UserSerieInfo.Usuario, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[739]", _UserSerieInfo.Serie, ModEnums.FieldType.STRING));
                return Functions.InsertinBook("351", _headerInfo,null, GetConnectionString());
            } else {
                throw new Exception(@"No se localizó la información del usuario a actualizar.");
            }
        } catch (Exception ex) {
            string errMsg = string.Format(@"No fue posible procesar la solicítud. El error presentado es: [{0}]", ex.Message);
            Console.WriteLine(errMsg);
            throw new Exception(errMsg);
        }
    }

    /// <summary>
    /// Adds Id as a field and also passes it to UpdateinBook as the record to update. A null
    /// argument throws and is rewrapped below with the console message.
    /// </summary>
    public int UpdateUserSerie(CLS_UserSerieInfo _UserSerieInfo) {
        List<CLS_FieldValues> _headerInfo;

        try {
            if (_UserSerieInfo != null) {
                _headerInfo = new List<CLS_FieldValues>();
                _headerInfo.Add(new CLS_FieldValues("Id", _UserSerieInfo.Id.ToString(), ModEnums.FieldType.INT));
                _headerInfo.Add(new CLS_FieldValues("[251]", _UserSerieInfo.Usuario, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[739]", _UserSerieInfo.Serie, ModEnums.FieldType.STRING));

                return Functions.UpdateinBook("351", _headerInfo, null, _UserSerieInfo.Id, GetConnectionString());

            } else {
                throw new Exception("No se especificó la llave de filtro para el catálogo a eliminar.");
            }
        } catch (Exception ex) {
            string errMsg = string.Format(@"No fue posible procesar la solicítud. El error presentado es: [{0}]", ex.Message);
            Console.WriteLine(errMsg);
            throw new Exception(errMsg);
        }
    }
}
