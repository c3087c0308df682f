/*
 * Turns payroll receipt data into rows for a payroll-relations book, and reads or links records in
 * that book and related comprobante tables by payroll key and UUID. FillRecibo11SAT and
 * FillRecibo12SAT each build a one-row DataTable from a payroll entity plus its Comprobante; both
 * take their columns from StructureNominaSAT, so their rows share one shape.
 * ActualizarComprobanteIdXUUID and GetSindicalizado ask CLS_MAESTRA for physical table names at
 * call time. They store the payroll book's table name in the shared bookname field, which each
 * call overwrites before using it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA.DataAccess;
using CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using static LORVAVEX.PROCNASA.Funciones;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Inherits the receipt data-access base class and overrides its book path and field-name set,
    /// so base members work against the payroll-relations book.
    /// </summary>
    public class CLS_ReciboSAT_DAL : CLS_ReciboDAL
    {
        #region Propiedades
        /// <summary>
        /// Returned by the FieldName override; assigning it there means CLS_RecbioSATFieldNames is
        /// a CLS_ReciboInfo.FieldNames.
        /// </summary>
        CLS_RecbioSATFieldNames fieldname = new CLS_RecbioSATFieldNames();
        /// <summary>
        /// Physical table name of the payroll book, set again at the start of each method that
        /// queries it, so no value carries over between calls.
        /// </summary>
        string bookname = string.Empty;
        #endregion
        #region Constructores

        /// <summary>
        /// The base connection string is replaced only when the system setting is non-empty;
        /// otherwise it stays at whatever the base class holds.
        /// </summary>
        public CLS_ReciboSAT_DAL()
        {
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                base.ConnectionString = CONFIG.SystemConnectionString;
            }
        }
        #endregion

        #region Propiedades

        /// <summary>
        /// Logical book path, not a table name; it is passed to GetHeaderTableName, whose result is
        /// then used as the table in queries.
        /// </summary>
        public override string BookName
        {
            get { return "AuditaNET>Nomina>Relacion de Pagos"; }
        }

        public override CLS_ReciboInfo.FieldNames FieldName
        {
            get { return fieldname; }
        }

        /// <summary>
        /// Sends two updates in a single batch, both keyed by payroll key and UUID: one for the
        /// payroll book joined with the comprobantes table, one for the SAT payroll table.
        /// </summary>
        public void ActualizarComprobanteIdXUUID(string claveNomina, string uuid)
        {
            // Table names are resolved through this instance's connection string, but the batch
            // below runs on CONFIG.SystemConnectionString; both are the same only when the
            // constructor copied the setting.
            CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            bookname = maestra.GetHeaderTableName(this.BookName);
            string NominaSATHead = maestra.GetHeaderTableName("AuditaNET>Comprobantes>Nóminas SAT");
            string compHead = maestra.GetHeaderTableName("Comprobantes");

            // The book id of the comprobantes header table is passed into the first query template
            // along with the table names.
            var compId = maestra.GetBookIdbyTableName(compHead);
            // Both SQL templates come from the lookup by id and are filled positionally with
            // string.Format, so their placeholders must match the argument order below.
            string queryComp = StringLookup.wk(996593521);
            string queryNominaSAT = StringLookup.wk(996591781);

            // The values are inlined rather than passed as parameters, so each goes through
            // EscapeSqlValue first; the two statements are joined with a newline and run in one
            // ExecuteNonQuery call.
            SqlHelper.ExecuteNonQuery(string.Format(queryComp, bookname, compHead, compId, EscapeSqlValue(claveNomina), EscapeSqlValue(uuid)) + Environment.NewLine +
                string.Format(queryNominaSAT, NominaSATHead, EscapeSqlValue(claveNomina), EscapeSqlValue(uuid)), CONFIG.SystemConnectionString);
        }
        /// <summary>
        /// Returns the Sindicalizado text of the first row matching the payroll key, or an empty
        /// string when no row matches.
        /// </summary>
        public string GetSindicalizado(string ClaveNomina)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                bookname = maestra.GetHeaderTableName(this.BookName);
                // Only the table name is formatted into the text; the key goes in as a parameter.
                string query = string.Format("SELECT {0} FROM {1} WHERE claveNomina = @claveNomina", "Sindicalizado", bookname);
                DataTable dt = new DataTable();
                using (SqlConnection cn = new SqlConnection(CONFIG.SystemConnectionString))
                using (SqlCommand cmd = new SqlCommand(query, cn))
                {
                    // A null key is sent as DBNull; under default settings "= NULL" matches no
                    // row, so the method then returns an empty string.
                    cmd.Parameters.AddWithValue("@claveNomina", (object)ClaveNomina ?? DBNull.Value);
                    using (SqlDataAdapter da = new SqlDataAdapter(cmd))
                    {
                        da.Fill(dt);
                    }
                }
                // Extra matching rows are ignored; only the first row's value is read.
                if (dt != null && dt.Rows.Count > 0)
                {
                    return dt.Rows[0]["Sindicalizado"].ToString();
                }
                else
                {
                    return String.Empty;
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception carrying only the original message;
                // the inner exception and its stack trace are not kept.
                throw new Exception(string.Format("No fue posible actualizar el complemento de comprobante \r\n {0}", ex.Message));
            }
        }

        /// <summary>
        /// Doubles each single quote so a value can sit inside a quoted SQL literal, for example
        /// O'Neil becomes O''Neil; null stays null.
        /// </summary>
        private static string EscapeSqlValue(string value)
        {
            return value?.Replace("'", "''");
        }


        /// <summary>
        /// Builds a one-row table from a version 1.1 payroll entity. Comprobante and its Receptor
        /// must be non-null and Conceptos must have at least one element. Columns not assigned
        /// here, such as TipoNomina and the Emisor columns, stay DBNull.
        /// </summary>
        public DataTable FillRecibo11SAT(CFDLib.Entities.NominaEntity Nomina11, Comprobante Comprobante, string UUID)
        {
            DataTable dt = StructureNominaSAT();
            DataRow DR = dt.NewRow();
            // Substitute for dates below year 1753, the lowest year the SQL Server datetime type
            // accepts; an unset DateTime has year 1 and so gets this value.
            DateTime iniDate = new DateTime(1754, 1, 1, 12, 0, 0);

            DR["Version"] = Nomina11.Version;
            DR["serieFactura"] = Comprobante.serie + Comprobante.folio;
            DR["folio"] = Comprobante.folio;
            DR["serie"] = Comprobante.serie;
            // The payroll key is always written as 1 by both fill methods.
            DR["ClaveNomina"] = 1;
            DR["TipoMoneda"] = sqlEscape(Comprobante.Moneda);
            // A missing exchange rate is stored as 0 instead of null.
            DR["TipoCambio"] = (Comprobante.TipoCambio == null) ? 0 : Convert.ToDecimal(Comprobante.TipoCambio);
            DR["NominaReferencia"] = string.Empty;
            DR["metodoDePago"] = sqlEscape(Comprobante.metodoDePago);
            DR["CondicionesPago"] = sqlEscape(Comprobante.condicionesDePago);
            DR["formaDePago"] = sqlEscape(Comprobante.formaDePago);
            DR["ReceptorRfc"] = Comprobante.Receptor.rfc;
            DR["ReceptorNombre"] = sqlEscape(Comprobante.Receptor.nombre);
            DR["ReceptorCalle"] = sqlEscape(Comprobante.Receptor.Domicilio?.calle);
            DR["ReceptorNoExterior"] = Comprobante.Receptor.Domicilio?.noExterior;
            DR["ReceptorNoInterior"] = Comprobante.Receptor.Domicilio?.noInterior;
            DR["ReceptorReferencia"] = sqlEscape(Comprobante.Receptor.Domicilio?.referencia);
            DR["ReceptorColonia"] = sqlEscape(Comprobante.Receptor.Domicilio?.colonia);
            DR["ReceptorLocalidad"] = sqlEscape(Comprobante.Receptor.Domicilio?.localidad);
            DR["ReceptorMunicipio"] = sqlEscape(Comprobante.Receptor.Domicilio?.municipio);
            DR["ReceptorEstado"] = sqlEscape(Comprobante.Receptor.Domicilio?.estado);
            DR["ReceptorPais"] = sqlEscape(Comprobante.Receptor.Domicilio?.pais);
            DR["ReceptorCodigoPostal"] = Comprobante.Receptor.Domicilio?.codigoPostal;
            DR["folioFiscalSustituye"] = string.Empty;
            // A missing perceptions entity counts as 0. For example, exempt 100 plus taxed 900
            // gives a subtotal of 1000.
            DR["subTotal"] = ((Nomina11.PercepcionesEntity == null) ? 0 : Nomina11.PercepcionesEntity.TotalExento) + ((Nomina11.PercepcionesEntity == null) ? 0 : Nomina11.PercepcionesEntity.TotalGravado);
            DR["descuento"] = StringLookup.wk(996538209);
            // Total is perceptions minus deductions, each taken as exempt plus taxed, with a
            // missing entity counted as 0. For example, 100 + 900 − 0 − 150 = 850.
            DR["Total"] = ((Nomina11.PercepcionesEntity == null) ? 0 : Nomina11.PercepcionesEntity.TotalExento) + ((Nomina11.PercepcionesEntity == null) ? 0 : Nomina11.PercepcionesEntity.TotalGravado) - ((Nomina11.DeduccionesEntity == null) ? 0 : Nomina11.DeduccionesEntity.TotalExento) - ((Nomina11.DeduccionesEntity == null) ? 0 : Nomina11.DeduccionesEntity.TotalGravado);
            // Reads the first concept only; an empty Conceptos array throws here.
            DR["concepto"] = sqlEscape(Comprobante.Conceptos[0].descripcion);
            DR["EmisorRegistroPatronal"] = Nomina11.RegistroPatronal;
            DR["NumEmpleado"] = Nomina11.NumEmpleado;
            DR["ReceptorCurp"] = Nomina11.Curp;
            DR["TipoRegimen"] = Nomina11.TipoRegimen;
            DR["NumSeguridadSocial"] = Nomina11.NumSeguridadSocial;
            // Each payment date below year 1753 is swapped for iniDate; later dates are kept as
            // they are.
            DR["FechaPago"] = (Nomina11.FechaPago.Year < 1753) ? iniDate : Nomina11.FechaPago;
            DR["FechaInicialPago"] = (Nomina11.FechaInicialPago.Year < 1753) ? iniDate : Nomina11.FechaInicialPago;
            DR["FechaFinalPago"] = (Nomina11.FechaFinalPago.Year < 1753) ? iniDate : Nomina11.FechaFinalPago;
            DR["NumDiasPagados"] = Nomina11.NumDiasPagados;
            DR["Departamento"] = Nomina11.Departamento;
            DR[StringLookup.wk(996474876)] = Nomina11.Clabe;
            DR["Banco"] = Nomina11.Banco;
            DR["FechaInicioRelLaboral"] = (Nomina11.FechaInicioRelLaboral.Year < 1753) ? iniDate : Nomina11.FechaInicioRelLaboral;
            DR["Antiguedad"] = Nomina11.Antiguedad;
            DR["Puesto"] = Nomina11.Puesto;
            DR["TipoContrato"] = Nomina11.TipoContrato;
            DR["TipoJornada"] = Nomina11.TipoJornada;
            DR["PeriodicidadPago"] = Nomina11.PeriodicidadPago;
            // Composite key of RFC, employee number, the initial and final payment dates as
            // yyyyMMdd, the UUID without dashes (a 36-character UUID gives 32 characters), and the
            // first concept with quotes removed, all joined by dashes. A null UUID or description
            // throws here.
            DR["Identificador"] = string.Format("{0}-{1}-{2}-{3}-{4}-{5}", Comprobante.Receptor.rfc, Nomina11.NumEmpleado, Nomina11.FechaInicialPago.ToString("yyyyMMdd"), Nomina11.FechaFinalPago.ToString("yyyyMMdd"), UUID.Replace("-", string.Empty), Comprobante.Conceptos[0].descripcion.Replace("'", string.Empty));
            DR["SalarioBaseCotApor"] = Nomina11.SalarioBaseCotApoor;
            DR["RiesgoPuesto"] = Nomina11.RiesgoPuesto;
            DR["SalarioDiarioIntegrado"] = Nomina11.SalarioDiarioIntegrado;
            // These columns, like the later one with a lookup name, all get the same lookup value
            // rather than data from the entity.
            DR["Reembolso"] = StringLookup.wk(996436961);
            DR["actualizarFecha"] = StringLookup.wk(996436961);
            DR["fechaProxPago"] = StringLookup.wk(996436961);
            DR["actualizarFecha"] = StringLookup.wk(996436961);
            DR["observaciones"] = StringLookup.wk(996436961);
            DR["fechaFolioSust"] = StringLookup.wk(996436961);
            DR["exentoNomina"] = StringLookup.wk(996436961);
            DR["gravadoNomina"] = StringLookup.wk(996436961);
            DR[StringLookup.wk(996473288)] = StringLookup.wk(996436961);
            DR["EmisorMontoRecursoPropio"] = StringLookup.wk(996436961);
            DR["TotalPrestamo"] = StringLookup.wk(996436961);
            dt.Rows.Add(DR);

            return dt;
        }
        /// <summary>
        /// Builds the same row shape from a version 1.2 payroll entity, whose issuer and recipient
        /// data sit in nested Emisor and Receptor objects that may be null.
        /// </summary>
        public DataTable FillRecibo12SAT(NominaEntity Nomina, Comprobante Comprobante, String UUID)
        {
            DataTable dt = StructureNominaSAT();
            DataRow DR = dt.NewRow();
            DR["Version"] = Nomina.Version;
            DR["TipoNomina"] = Nomina.TipoNomina;
            // Unlike the 1.1 path, a date below year 1753 is replaced with DateTime.MinValue, not
            // a 1754 date.
            DR["FechaPago"] = (Nomina.FechaPago.Year < 1753) ? DateTime.MinValue : Nomina.FechaPago;
            DR["FechaInicialPago"] = (Nomina.FechaInicialPago.Year < 1753) ? DateTime.MinValue : Nomina.FechaInicialPago;
            DR["FechaFinalPago"] = (Nomina.FechaFinalPago.Year < 1753) ? DateTime.MinValue : Nomina.FechaFinalPago;
            DR["NumDiasPagados"] = Nomina.NumDiasPagados;
            // With no Emisor, every issuer column gets an empty string and the own-resource amount
            // gets 0, so none of them is left DBNull.
            if (Nomina.Emisor != null)
            {
                DR["EmisorCurp"] = (string.IsNullOrEmpty(Nomina.Emisor.Curp)) ? string.Empty : Nomina.Emisor.Curp;
                DR["EmisorRegistroPatronal"] = (string.IsNullOrEmpty(Nomina.Emisor.RegistroPatronal)) ? string.Empty : Nomina.Emisor.RegistroPatronal;
                DR["EmisorRfcPatronOrigen"] = (string.IsNullOrEmpty(Nomina.Emisor.RfcPatronOrigen)) ? string.Empty : Nomina.Emisor.RfcPatronOrigen;
                // The resource origin and own-resource amount come only from EntidadSNCF; without
                // it they default to an empty string and 0.
                if (Nomina.Emisor.EntidadSNCF != null)
                {
                    DR["EmisorOrigenRerurso"] = (string.IsNullOrEmpty(Nomina.Emisor.EntidadSNCF.OrigenRecurso)) ? string.Empty : Nomina.Emisor.EntidadSNCF.OrigenRecurso;
                    DR["EmisorMontoRecursoPropio"] = Nomina.Emisor.EntidadSNCF.MontoRecursoPropio; ;
                }
                else
                {
                    DR["EmisorOrigenRerurso"] = String.Empty;
                    DR["EmisorMontoRecursoPropio"] = 0;
                }

            }
            else
            {
                DR["EmisorCurp"] = string.Empty;
                DR["EmisorRegistroPatronal"] = string.Empty;
                DR["EmisorRfcPatronOrigen"] = string.Empty;
                DR["EmisorOrigenRerurso"] = string.Empty;
                DR["EmisorMontoRecursoPropio"] = 0;
            }
            // Each recipient string becomes an empty string when it is null or empty; salary
            // amounts are copied unchanged.
            if (Nomina.Receptor != null)
            {
                DR["ReceptorCurp"] = (string.IsNullOrEmpty(Nomina.Receptor.Curp)) ? string.Empty : Nomina.Receptor.Curp;
                DR["NumSeguridadSocial"] = (string.IsNullOrEmpty(Nomina.Receptor.NumSeguridadSocial)) ? string.Empty : Nomina.Receptor.NumSeguridadSocial;
                // Only the default year-1 date is replaced here, with midnight of 1754-01-01; any
                // other date is kept, even one below 1753.
                DR["FechaInicioRelLaboral"] = (Nomina.Receptor.FechaInicioRelLaboral.Year == 1) ? new DateTime(1754, 1, 1) : Nomina.Receptor.FechaInicioRelLaboral;
                DR["Antiguedad"] = (string.IsNullOrEmpty(Nomina.Receptor.Antigüedad)) ? string.Empty : Nomina.Receptor.Antigüedad;
                DR["TipoContrato"] = (string.IsNullOrEmpty(Nomina.Receptor.TipoContrato)) ? string.Empty : Nomina.Receptor.TipoContrato;
                DR["Sindicalizado"] = (string.IsNullOrEmpty(Nomina.Receptor.Sindicalizado)) ? string.Empty : Nomina.Receptor.Sindicalizado;
                DR["TipoJornada"] = (string.IsNullOrEmpty(Nomina.Receptor.TipoJornada)) ? string.Empty : Nomina.Receptor.TipoJornada;
                DR["TipoRegimen"] = (string.IsNullOrEmpty(Nomina.Receptor.TipoRegimen)) ? string.Empty : Nomina.Receptor.TipoRegimen;
                DR["NumEmpleado"] = (string.IsNullOrEmpty(Nomina.Receptor.NumEmpleado)) ? string.Empty : Nomina.Receptor.NumEmpleado;
                DR["Departamento"] = (string.IsNullOrEmpty(Nomina.Receptor.Departamento)) ? string.Empty : Nomina.Receptor.Departamento;
                DR["Puesto"] = (string.IsNullOrEmpty(Nomina.Receptor.Puesto)) ? string.Empty : Nomina.Receptor.Puesto;
                DR["RiesgoPuesto"] = (string.IsNullOrEmpty(Nomina.Receptor.RiesgoPuesto)) ? string.Empty : Nomina.Receptor.RiesgoPuesto;
                DR["PeriodicidadPago"] = (string.IsNullOrEmpty(Nomina.Receptor.PeriodicidadPago)) ? string.Empty : Nomina.Receptor.PeriodicidadPago;
                DR["Banco"] = (string.IsNullOrEmpty(Nomina.Receptor.Banco)) ? string.Empty : Nomina.Receptor.Banco;
                // The bank account number goes into the Clabe column.
                DR["Clabe"] = (string.IsNullOrEmpty(Nomina.Receptor.CuentaBancaria)) ? string.Empty : Nomina.Receptor.CuentaBancaria;
                DR["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor;
                DR["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado;
                DR["ClaveEntFed"] = (string.IsNullOrEmpty(Nomina.Receptor.ClaveEntFed)) ? string.Empty : Nomina.Receptor.ClaveEntFed;
                // Subcontracting and loan total are not taken from the entity; they are always
                // written as empty and 0.
                DR["ccSubcontratacion"] = string.Empty;
                DR["TotalPrestamo"] = 0;
            }
            else
            {

                // With no Receptor, every recipient column gets an empty string, 0 or
                // DateTime.MinValue, so the row has no DBNull recipient fields.
                DR["ReceptorCurp"] = string.Empty;
                DR["NumSeguridadSocial"] = string.Empty;
                DR["FechaInicioRelLaboral"] = DateTime.MinValue;
                DR["Antiguedad"] = string.Empty;
                DR["TipoContrato"] = string.Empty;
                DR["Sindicalizado"] = string.Empty;
                DR["TipoJornada"] = string.Empty;
                DR["TipoRegimen"] = string.Empty;
                DR["NumEmpleado"] = string.Empty;
                DR["Departamento"] = string.Empty;
                DR["Puesto"] = string.Empty;
                DR["RiesgoPuesto"] = string.Empty;
                DR["PeriodicidadPago"] = string.Empty;
                DR["Banco"] = string.Empty;
                DR["Clabe"] = string.Empty;
                DR["SalarioBaseCotApor"] = 0;
                DR["SalarioDiarioIntegrado"] = 0;
                DR["ClaveEntFed"] = string.Empty;
                DR["ccSubcontratacion"] = string.Empty;
                DR["TotalPrestamo"] = 0;
                DR["SalarioDiarioIntegrado"] = 0;
                DR["ClaveEntFed"] = string.Empty;
            }
            // The fields below come from the Comprobante, as in the 1.1 path; Comprobante.Receptor
            // must be non-null and a missing Domicilio yields null address fields.
            DR["serieFactura"] = Comprobante.serie + Comprobante.folio;
            DR["folio"] = Comprobante.folio;
            DR["serie"] = Comprobante.serie;
            DR["ClaveNomina"] = 1;
            DR["TipoMoneda"] = Comprobante.Moneda;
            DR["TipoCambio"] = (Comprobante.TipoCambio == null) ? 0 : Convert.ToDecimal(Comprobante.TipoCambio);
            DR["NominaReferencia"] = string.Empty;
            DR["metodoDePago"] = sqlEscape(Comprobante.metodoDePago);
            DR["CondicionesPago"] = sqlEscape(Comprobante.condicionesDePago);
            DR["formaDePago"] = sqlEscape(Comprobante.formaDePago);
            DR["ReceptorRfc"] = Comprobante.Receptor.rfc;
            DR["ReceptorNombre"] = sqlEscape(Comprobante.Receptor.nombre);
            DR["ReceptorCalle"] = sqlEscape(Comprobante.Receptor.Domicilio?.calle);
            DR["ReceptorNoExterior"] = Comprobante.Receptor.Domicilio?.noExterior;
            DR["ReceptorNoInterior"] = Comprobante.Receptor.Domicilio?.noInterior;
            DR["ReceptorReferencia"] = sqlEscape(Comprobante.Receptor.Domicilio?.referencia);
            DR["ReceptorColonia"] = sqlEscape(Comprobante.Receptor.Domicilio?.colonia);
            DR["ReceptorLocalidad"] = sqlEscape(Comprobante.Receptor.Domicilio?.localidad);
            DR["ReceptorMunicipio"] = sqlEscape(Comprobante.Receptor.Domicilio?.municipio);
            DR["ReceptorEstado"] = Comprobante.Receptor.Domicilio?.estado;
            DR["ReceptorPais"] = Comprobante.Receptor.Domicilio?.pais;
            DR["ReceptorCodigoPostal"] = Comprobante.Receptor.Domicilio?.codigoPostal;
            DR["folioFiscalSustituye"] = string.Empty;
            // Subtotal adds other payments to perceptions. For example, perceptions 1000 and other
            // payments 50 give 1050.
            DR["subTotal"] = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos;
            DR[StringLookup.wk(996473288)] = 0;
            DR["descuento"] = StringLookup.wk(996538209);
            // Deductions are subtracted from the sum. With perceptions 1000, deductions 200 and
            // other payments 50, the total is 850.
            DR["Total"] = Nomina.TotalPercepciones - Nomina.TotalDeducciones + Nomina.TotalOtrosPagos;
            DR["concepto"] = sqlEscape(Comprobante.Conceptos[0].descripcion);
            // Same composite key as the 1.1 path; with no Receptor the employee-number part is
            // empty, leaving two dashes next to each other.
            DR["Identificador"] = string.Format("{0}-{1}-{2}-{3}-{4}-{5}", Comprobante.Receptor.rfc, Nomina.Receptor?.NumEmpleado, Nomina.FechaInicialPago.ToString("yyyyMMdd"), Nomina.FechaFinalPago.ToString("yyyyMMdd"), UUID.Replace("-", string.Empty), Comprobante.Conceptos[0].descripcion.Replace("'", string.Empty));
            DR["Reembolso"] = StringLookup.wk(996436961);
            DR["actualizarFecha"] = StringLookup.wk(996436961);
            DR["fechaProxPago"] = StringLookup.wk(996436961);
            DR["observaciones"] = StringLookup.wk(996436961);
            DR["fechaFolioSust"] = StringLookup.wk(996436961);
            DR["exentoNomina"] = StringLookup.wk(996436961);
            DR["gravadoNomina"] = StringLookup.wk(996436961);

            // The row is added only after every column is set; the returned table always holds
            // exactly this one row.
            dt.Rows.Add(DR);
            return dt;
        }

        /// <summary>
        /// Defines the shared column list for both fill methods. Each column is added by name only,
        /// which gives it ADO.NET's default string data type. Some names come from the lookup, so
        /// they must differ from the literal names or the table rejects them as duplicates.
        /// </summary>
        private DataTable StructureNominaSAT()
        {
            return new DataTable()
            {
                Columns =
                {
                    "Version", "TipoNomina", "FechaPago", "FechaInicialPago", "FechaFinalPago", "NumDiasPagados",
                    "EmisorCurp", "EmisorRegistroPatronal", "EmisorRfcPatronOrigen", "EmisorOrigenRerurso", "EmisorMontoRecursoPropio",
                    "ReceptorCurp", "NumSeguridadSocial", "FechaInicioRelLaboral", "Antiguedad", "TipoContrato", "Sindicalizado",
                    "TipoJornada", "TipoRegimen", "NumEmpleado", "Departamento", "Puesto", "RiesgoPuesto", "PeriodicidadPago",
                    "Banco", "Clabe", "SalarioBaseCotApor", "SalarioDiarioIntegrado", "ClaveEntFed", "ccSubcontratacion",
                    "serieFactura", "folio", "serie", "ClaveNomina", "TipoMoneda", "TipoCambio", "NominaReferencia",
                    "metodoDePago", "CondicionesPago", "formaDePago", "ReceptorRfc", "ReceptorNombre", "ReceptorCalle",
                    "ReceptorNoExterior", "ReceptorNoInterior", "ReceptorReferencia", "ReceptorColonia", "ReceptorLocalidad",
                    "ReceptorMunicipio", "ReceptorEstado", "ReceptorPais", "ReceptorCodigoPostal", "folioFiscalSustituye",
                    "subTotal", StringLookup.wk(996473288), "descuento", StringLookup.wk(996474876), "Total", "concepto", "Identificador",
                    "Reembolso", "actualizarFecha", "fechaProxPago", "observaciones", "fechaFolioSust", "exentoNomina",
                    "gravadoNomina", "TotalPrestamo", StringLookup.wk(996473867)
                }
            };
        }
        #endregion
    }
}
