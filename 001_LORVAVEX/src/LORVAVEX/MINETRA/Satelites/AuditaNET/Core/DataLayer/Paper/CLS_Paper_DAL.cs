using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using Col = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_Paper_Info.FielNames;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// Acceso a datos del Papel de Trabajo SAP (book MaestraSAP): documentos de SAP contra los CFDI y sus pagos.
    /// </summary>
    public class CLS_Paper_DAL
    {
        #region PROPIEDADES

        public const string BookName = "MaestraSAP";

        public string ConnectionString { get; set; }

        #endregion

        #region CONSTRUCTORES

        public CLS_Paper_DAL()
        {
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region ENTIDAD

        public CLS_Paper_Info GetEntityObject(DataRow row)
        {
            CLS_Paper_Info info = new CLS_Paper_Info();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.Id) && row[CLS_Paper_Info.FielNames.Id] != DBNull.Value)
                info.Id = Convert.ToInt32(row[CLS_Paper_Info.FielNames.Id]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.DocumentCode) && row[CLS_Paper_Info.FielNames.DocumentCode] != DBNull.Value && row[CLS_Paper_Info.FielNames.DocumentCode].ToString() != string.Empty)
                info.DocumentCode = row[CLS_Paper_Info.FielNames.DocumentCode].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.ReceptionDate) && row[CLS_Paper_Info.FielNames.ReceptionDate] != DBNull.Value && row[CLS_Paper_Info.FielNames.ReceptionDate].ToString() != string.Empty)
                info.ReceptionDate = Convert.ToDateTime(row[CLS_Paper_Info.FielNames.ReceptionDate]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.BatchNumber) && row[CLS_Paper_Info.FielNames.BatchNumber] != DBNull.Value && row[CLS_Paper_Info.FielNames.BatchNumber].ToString() != string.Empty)
                info.BatchNumber = Convert.ToInt32(row[CLS_Paper_Info.FielNames.BatchNumber]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CompanyCode) && row[CLS_Paper_Info.FielNames.CompanyCode] != DBNull.Value && row[CLS_Paper_Info.FielNames.CompanyCode].ToString() != string.Empty)
                info.CompanyCode = row[CLS_Paper_Info.FielNames.CompanyCode].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CompanyName) && row[CLS_Paper_Info.FielNames.CompanyName] != DBNull.Value && row[CLS_Paper_Info.FielNames.CompanyName].ToString() != string.Empty)
                info.CompanyName = row[CLS_Paper_Info.FielNames.CompanyName].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CompanyRFC) && row[CLS_Paper_Info.FielNames.CompanyRFC] != DBNull.Value && row[CLS_Paper_Info.FielNames.CompanyRFC].ToString() != string.Empty)
                info.CompanyRFC = row[CLS_Paper_Info.FielNames.CompanyRFC].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CustomerNumber) && row[CLS_Paper_Info.FielNames.CustomerNumber] != DBNull.Value && row[CLS_Paper_Info.FielNames.CustomerNumber].ToString() != string.Empty)
                info.CustomerNumber = row[CLS_Paper_Info.FielNames.CustomerNumber].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CustomerName) && row[CLS_Paper_Info.FielNames.CustomerName] != DBNull.Value && row[CLS_Paper_Info.FielNames.CustomerName].ToString() != string.Empty)
                info.CustomerName = row[CLS_Paper_Info.FielNames.CustomerName].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CustomerRFC) && row[CLS_Paper_Info.FielNames.CustomerRFC] != DBNull.Value && row[CLS_Paper_Info.FielNames.CustomerRFC].ToString() != string.Empty)
                info.CustomerRFC = row[CLS_Paper_Info.FielNames.CustomerRFC].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.VendorNumber) && row[CLS_Paper_Info.FielNames.VendorNumber] != DBNull.Value && row[CLS_Paper_Info.FielNames.VendorNumber].ToString() != string.Empty)
                info.VendorNumber = row[CLS_Paper_Info.FielNames.VendorNumber].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.VendorName) && row[CLS_Paper_Info.FielNames.VendorName] != DBNull.Value && row[CLS_Paper_Info.FielNames.VendorName].ToString() != string.Empty)
                info.VendorName = row[CLS_Paper_Info.FielNames.VendorName].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.VendorRFC) && row[CLS_Paper_Info.FielNames.VendorRFC] != DBNull.Value && row[CLS_Paper_Info.FielNames.VendorRFC].ToString() != string.Empty)
                info.VendorRFC = row[CLS_Paper_Info.FielNames.VendorRFC].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiDocumentType) && row[CLS_Paper_Info.FielNames.CfdiDocumentType] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiDocumentType].ToString() != string.Empty)
                info.CfdiDocumentType = row[CLS_Paper_Info.FielNames.CfdiDocumentType].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiUUID) && row[CLS_Paper_Info.FielNames.CfdiUUID] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiUUID].ToString() != string.Empty)
                info.CfdiUUID = row[CLS_Paper_Info.FielNames.CfdiUUID].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiMontoTotal) && row[CLS_Paper_Info.FielNames.CfdiMontoTotal] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiMontoTotal].ToString() != string.Empty)
                info.CfdiMontoTotal = Convert.ToDecimal(row[CLS_Paper_Info.FielNames.CfdiMontoTotal]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiMoneda) && row[CLS_Paper_Info.FielNames.CfdiMoneda] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiMoneda].ToString() != string.Empty)
                info.CfdiMoneda = row[CLS_Paper_Info.FielNames.CfdiMoneda].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiTipodeCambio) && row[CLS_Paper_Info.FielNames.CfdiTipodeCambio] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiTipodeCambio].ToString() != string.Empty)
                info.CfdiTipodeCambio = Convert.ToDecimal(row[CLS_Paper_Info.FielNames.CfdiTipodeCambio]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiTaxCode) && row[CLS_Paper_Info.FielNames.CfdiTaxCode] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiTaxCode].ToString() != string.Empty)
                info.CfdiTaxCode = Convert.ToInt32(row[CLS_Paper_Info.FielNames.CfdiTaxCode]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiPaymentTerms) && row[CLS_Paper_Info.FielNames.CfdiPaymentTerms] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiPaymentTerms].ToString() != string.Empty)
                info.CfdiPaymentTerms = row[CLS_Paper_Info.FielNames.CfdiPaymentTerms].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiNumRegistroSAP) && row[CLS_Paper_Info.FielNames.CfdiNumRegistroSAP] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiNumRegistroSAP].ToString() != string.Empty)
                info.CfdiNumRegistroSAP = row[CLS_Paper_Info.FielNames.CfdiNumRegistroSAP].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP) && row[CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP] != DBNull.Value && row[CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP].ToString() != string.Empty)
                info.CfdiFechaRegistroSAP = Convert.ToDateTime(row[CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentBanckName) && row[CLS_Paper_Info.FielNames.PaymentBanckName] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentBanckName].ToString() != string.Empty)
                info.PaymentBanckName = row[CLS_Paper_Info.FielNames.PaymentBanckName].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentUUID) && row[CLS_Paper_Info.FielNames.PaymentUUID] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentUUID].ToString() != string.Empty)
                info.PaymentUUID = row[CLS_Paper_Info.FielNames.PaymentUUID].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentMontoTotal) && row[CLS_Paper_Info.FielNames.PaymentMontoTotal] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentMontoTotal].ToString() != string.Empty)
                info.PaymentMontoTotal = Convert.ToDecimal(row[CLS_Paper_Info.FielNames.PaymentMontoTotal]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentMoneda) && row[CLS_Paper_Info.FielNames.PaymentMoneda] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentMoneda].ToString() != string.Empty)
                info.PaymentMoneda = row[CLS_Paper_Info.FielNames.PaymentMoneda].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentTipodeCambio) && row[CLS_Paper_Info.FielNames.PaymentTipodeCambio] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentTipodeCambio].ToString() != string.Empty)
                info.PaymentTipodeCambio = Convert.ToDecimal(row[CLS_Paper_Info.FielNames.PaymentTipodeCambio]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentNumRegistroSAP) && row[CLS_Paper_Info.FielNames.PaymentNumRegistroSAP] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentNumRegistroSAP].ToString() != string.Empty)
                info.PaymentNumRegistroSAP = row[CLS_Paper_Info.FielNames.PaymentNumRegistroSAP].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP) && row[CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP] != DBNull.Value && row[CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP].ToString() != string.Empty)
                info.PaymentFechaRegistroSAP = Convert.ToDateTime(row[CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP]);
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.ProfitCenter) && row[CLS_Paper_Info.FielNames.ProfitCenter] != DBNull.Value && row[CLS_Paper_Info.FielNames.ProfitCenter].ToString() != string.Empty)
                info.ProfitCenter = row[CLS_Paper_Info.FielNames.ProfitCenter].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.InvoiceDocNum) && row[CLS_Paper_Info.FielNames.InvoiceDocNum] != DBNull.Value && row[CLS_Paper_Info.FielNames.InvoiceDocNum].ToString() != string.Empty)
                info.InvoiceDocNum = row[CLS_Paper_Info.FielNames.InvoiceDocNum].ToString();
            if (row.Table.Columns.Contains(CLS_Paper_Info.FielNames.MotivoCambio) && row[CLS_Paper_Info.FielNames.MotivoCambio] != DBNull.Value && row[CLS_Paper_Info.FielNames.MotivoCambio].ToString() != string.Empty)
                info.MotivoCambio = row[CLS_Paper_Info.FielNames.MotivoCambio].ToString();
            return info;
        }

        public CLS_Paper_Info GetEntityObject(int id)
        {
            DataTable dt = Query(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND NUM_DOC = @id", TableName), new SqlParameter("@id", id));
            return dt.Rows.Count > 0 ? GetEntityObject(dt.Rows[0]) : null;
        }

        public int Insert(CLS_Paper_Info Info)
        {
            return Functions.InsertinBook(BookName, GetFieldValues(Info), null, this.ConnectionString);
        }

        public int Insert(DataRow Dr)
        {
            return Insert(GetEntityObject(Dr));
        }

        public int Update(CLS_Paper_Info Info)
        {
            return Functions.UpdateinBook(BookName, GetFieldValues(Info), null, Info.Id, this.ConnectionString);
        }

        public int Update(DataRow Dr, int Id)
        {
            CLS_Paper_Info info = GetEntityObject(Dr);
            info.Id = Id;
            return Update(info);
        }

        /// <summary>Los valores del documento que tienen columna en el book MaestraSAP (CLS_Paper_BAL.GetFieldCollectionStructure).</summary>
        private List<CLS_FieldValues> GetFieldValues(CLS_Paper_Info Info)
        {
            return new List<CLS_FieldValues>
            {
                new CLS_FieldValues(CLS_Paper_Info.FielNames.DocumentCode, Info.DocumentCode, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.ReceptionDate, Info.ReceptionDate.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.VendorNumber, Info.VendorNumber, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.VendorName, Info.VendorName, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.VendorRFC, Info.VendorRFC, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.CfdiUUID, Info.CfdiUUID, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.CfdiMontoTotal, Info.CfdiMontoTotal.ToString(CultureInfo.InvariantCulture), ModEnums.FieldType.Numeric),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.CfdiPaymentTerms, Info.CfdiPaymentTerms, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.CfdiNumRegistroSAP, Info.CfdiNumRegistroSAP, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP, Info.CfdiFechaRegistroSAP.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.PaymentUUID, Info.PaymentUUID, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.PaymentMontoTotal, Info.PaymentMontoTotal.ToString(CultureInfo.InvariantCulture), ModEnums.FieldType.Numeric),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.PaymentNumRegistroSAP, Info.PaymentNumRegistroSAP, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP, Info.PaymentFechaRegistroSAP.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Paper_Info.FielNames.InvoiceDocNum, Info.InvoiceDocNum, ModEnums.FieldType.Text)
            };
        }

        #endregion

        #region REPORTES Y CONSULTAS

        /// <summary>
        /// Papel de trabajo del periodo sobre la fecha dada (Campo), de un RFC, UUID o número de registro SAP;
        /// el tipo de reporte "Proveedores" deja sólo los documentos con proveedor (el book no tiene datos de clientes).
        /// </summary>
        public DataTable ReportePaper(string Campo, string FechaInicial, string FechaFinal, string RFC, string UUID, string Numref, string TipoReporte)
        {
            StringBuilder query = new StringBuilder(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND CAST({1} AS DATE) BETWEEN @ini AND @fin", TableName, DateColumn(Campo)));
            query.Append(" AND (@rfc = '' OR " + Col.VendorRFC + " = @rfc)");
            query.Append(" AND (@uuid = '' OR " + Col.CfdiUUID + " = @uuid OR " + Col.PaymentUUID + " = @uuid)");
            query.Append(" AND (@numref = '' OR " + Col.CfdiNumRegistroSAP + " = @numref OR " + Col.PaymentNumRegistroSAP + " = @numref)");
            if (string.Equals(TipoReporte, "Proveedores", StringComparison.OrdinalIgnoreCase))
                query.Append(" AND ISNULL(" + Col.VendorRFC + ", '') <> ''");
            query.Append(" ORDER BY " + Col.DocumentCode);
            return Query(query.ToString(), new SqlParameter("@ini", FechaInicial ?? string.Empty), new SqlParameter("@fin", FechaFinal ?? string.Empty),
                new SqlParameter("@rfc", RFC ?? string.Empty), new SqlParameter("@uuid", UUID ?? string.Empty), new SqlParameter("@numref", Numref ?? string.Empty));
        }

        /// <summary>
        /// Papel de trabajo del periodo (CampoFecha): por estatus ("Conciliado": con CFDI y pago; "Pendiente": sin alguno),
        /// códigos de documento a incluir o excluir (separados por coma) y un intervalo de códigos de documento (el book no tiene el tipo de documento CFDI).
        /// </summary>
        public DataTable ReportePaper02(string FechaInicial, string FechaFinal, string Status, string Tipo, string CampoFecha, string Incluir, string Excluir, string Inter_Ini, string Inter_Fin)
        {
            List<SqlParameter> parameters = new List<SqlParameter>
            {
                new SqlParameter("@ini", FechaInicial ?? string.Empty), new SqlParameter("@fin", FechaFinal ?? string.Empty),
                new SqlParameter("@interIni", Inter_Ini ?? string.Empty), new SqlParameter("@interFin", Inter_Fin ?? string.Empty)
            };
            StringBuilder query = new StringBuilder(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND CAST({1} AS DATE) BETWEEN @ini AND @fin", TableName, DateColumn(CampoFecha)));
            query.Append(" AND (@interIni = '' OR " + Col.DocumentCode + " >= @interIni) AND (@interFin = '' OR " + Col.DocumentCode + " <= @interFin)");
            if (string.Equals(Status, "Conciliado", StringComparison.OrdinalIgnoreCase))
                query.Append(" AND ISNULL(" + Col.CfdiUUID + ", '') <> '' AND ISNULL(" + Col.PaymentUUID + ", '') <> ''");
            else if (string.Equals(Status, "Pendiente", StringComparison.OrdinalIgnoreCase))
                query.Append(" AND (ISNULL(" + Col.CfdiUUID + ", '') = '' OR ISNULL(" + Col.PaymentUUID + ", '') = '')");
            string incluir = InList(Col.DocumentCode, Incluir, "@inc", parameters);
            if (incluir.Length > 0)
                query.Append(" AND " + incluir);
            string excluir = InList(Col.DocumentCode, Excluir, "@exc", parameters);
            if (excluir.Length > 0)
                query.Append(" AND NOT " + excluir);
            query.Append(" ORDER BY " + Col.DocumentCode);
            return Query(query.ToString(), parameters.ToArray());
        }

        public DataTable GetSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND CAST(" + Col.ReceptionDate + " AS DATE) BETWEEN @ini AND @fin AND " + Col.DocumentCode + " = @code", TableName),
                new SqlParameter("@ini", FechaInicial ?? string.Empty), new SqlParameter("@fin", FechaFinal ?? string.Empty), new SqlParameter("@code", DocumentoCode ?? string.Empty));
        }

        public int EliminarSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            return Execute(string.Format("DELETE FROM {0} WHERE NUM_DOC > 0 AND CAST(" + Col.ReceptionDate + " AS DATE) BETWEEN @ini AND @fin AND " + Col.DocumentCode + " = @code", TableName),
                new SqlParameter("@ini", FechaInicial ?? string.Empty), new SqlParameter("@fin", FechaFinal ?? string.Empty), new SqlParameter("@code", DocumentoCode ?? string.Empty));
        }

        /// <summary>
        /// Documentos cuyo número de registro SAP (del CFDI o del pago) es el dado; el filtro, si lo hay, es una condición adicional.
        /// </summary>
        public DataTable SearchNumRegistroSAP(string NumRegistro, string Filtro)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND (" + Col.CfdiNumRegistroSAP + " = @num OR " + Col.PaymentNumRegistroSAP + " = @num){1}", TableName,
                string.IsNullOrWhiteSpace(Filtro) ? string.Empty : " AND (" + Filtro + ")"), new SqlParameter("@num", NumRegistro ?? string.Empty));
        }

        /// <summary>
        /// Plantilla del book: su tabla sin renglones, con sus columnas.
        /// </summary>
        public DataTable GetTempletePaper(string BookNameTempletes)
        {
            return Query(string.Format("SELECT TOP 0 * FROM {0}", GetTable(BookNameTempletes)));
        }

        #endregion

        #region VERIFICACIONES

        public int VaciarTemp()
        {
            return Execute(string.Format("DELETE FROM {0}", TableName));
        }

        /// <summary>
        /// Cuántos documentos tienen ese código, UUID del CFDI y del pago y montos.
        /// </summary>
        public int VerificarUUID(string DocCode, string CFDIUUID, string PAYMENTUUID, decimal CFDITotal, decimal PaymentTotal)
        {
            return Count(string.Format("SELECT COUNT(*) FROM {0} WHERE NUM_DOC > 0 AND " + Col.DocumentCode + " = @code AND ISNULL(" + Col.CfdiUUID + ", '') = @cfdi AND ISNULL(" + Col.PaymentUUID + ", '') = @pago AND ISNULL(" + Col.CfdiMontoTotal + ", 0) = @cfdiTotal AND ISNULL(" + Col.PaymentMontoTotal + ", 0) = @pagoTotal", TableName),
                new SqlParameter("@code", DocCode ?? string.Empty), new SqlParameter("@cfdi", CFDIUUID ?? string.Empty), new SqlParameter("@pago", PAYMENTUUID ?? string.Empty),
                new SqlParameter("@cfdiTotal", CFDITotal), new SqlParameter("@pagoTotal", PaymentTotal));
        }

        /// <summary>
        /// Cuántos documentos tienen ese código y números de registro SAP del CFDI y del pago.
        /// </summary>
        public int VerificarUUID(string CfdiNumRegistroSAP, string DocumentCode, string PaymentNumRegistroSAP)
        {
            return Count(string.Format("SELECT COUNT(*) FROM {0} WHERE NUM_DOC > 0 AND " + Col.DocumentCode + " = @code AND ISNULL(" + Col.CfdiNumRegistroSAP + ", '') = @cfdi AND ISNULL(" + Col.PaymentNumRegistroSAP + ", '') = @pago", TableName),
                new SqlParameter("@code", DocumentCode ?? string.Empty), new SqlParameter("@cfdi", CfdiNumRegistroSAP ?? string.Empty), new SqlParameter("@pago", PaymentNumRegistroSAP ?? string.Empty));
        }

        /// <summary>
        /// Cuántos documentos tienen ese documento de pago SAP.
        /// </summary>
        public int VerificarDoctoPago39(string DoctoPago39)
        {
            return Count(string.Format("SELECT COUNT(*) FROM {0} WHERE NUM_DOC > 0 AND " + Col.PaymentNumRegistroSAP + " = @docto", TableName), new SqlParameter("@docto", DoctoPago39 ?? string.Empty));
        }

        #endregion

        #region ARCHIVOS

        /// <summary>
        /// Carga las hojas del libro de Excel, una tabla por hoja.
        /// </summary>
        public DataSet CargarExcel(string FileName)
        {
            DataSet ds = new DataSet();
            using (OleDbConnection connection = new OleDbConnection(string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=\"Excel 12.0 Xml;HDR=YES;IMEX=1\"", FileName)))
            {
                connection.Open();
                DataTable sheets = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, null);
                foreach (DataRow sheet in sheets.Rows)
                {
                    string sheetName = sheet["TABLE_NAME"].ToString();
                    DataTable table = new DataTable(sheetName.Trim('\'', '$'));
                    new OleDbDataAdapter(string.Format("SELECT * FROM [{0}]", sheetName), connection).Fill(table);
                    ds.Tables.Add(table);
                }
            }
            return ds;
        }

        /// <summary>
        /// Convierte un archivo de texto delimitado (por |, tabulador, ; o ,) en una tabla; la primera línea trae los nombres de las columnas.
        /// </summary>
        public DataTable ConvertToDataTable(string path)
        {
            DataTable dt = new DataTable(Path.GetFileNameWithoutExtension(path));
            string[] lines = File.ReadAllLines(path, Encoding.Default).Where(l => l.Trim().Length > 0).ToArray();
            if (lines.Length == 0)
                return dt;

            char separator = new[] { '|', '\t', ';', ',' }.FirstOrDefault(c => lines[0].IndexOf(c) >= 0);
            if (separator == default(char))
                separator = ',';
            foreach (string header in lines[0].Split(separator))
                dt.Columns.Add(header.Trim());
            foreach (string line in lines.Skip(1))
            {
                string[] values = line.Split(separator);
                DataRow row = dt.NewRow();
                for (int i = 0; i < dt.Columns.Count && i < values.Length; i++)
                    row[i] = values[i].Trim();
                dt.Rows.Add(row);
            }
            return dt;
        }

        #endregion

        #region ESTRUCTURA

        public int CreateMaestraSAPIndex()
        {
            StringBuilder qry = new StringBuilder();
            foreach (string column in new[] { Col.ReceptionDate, Col.DocumentCode })
            {
                qry.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", TableName, column));
                qry.AppendLine(string.Format("CREATE INDEX [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", TableName, column));
            }
            return SqlHelper.ExecuteNonQuery(qry.ToString(), this.ConnectionString);
        }

        /// <summary>
        /// Crea o actualiza la función dbo.UTILfn_Split, que parte un texto por un separador en una tabla (Id, Valor).
        /// </summary>
        public int Alter_UTILfn_Split()
        {
            Execute("IF OBJECT_ID('dbo.UTILfn_Split') IS NULL EXEC('CREATE FUNCTION dbo.UTILfn_Split() RETURNS @t TABLE (Id INT) AS BEGIN RETURN END')");
            return Execute(@"ALTER FUNCTION dbo.UTILfn_Split (@Texto NVARCHAR(MAX), @Separador NVARCHAR(5))
RETURNS @Valores TABLE (Id INT IDENTITY(1,1), Valor NVARCHAR(MAX))
AS
BEGIN
    DECLARE @Posicion INT = CHARINDEX(@Separador, @Texto)
    WHILE @Posicion > 0
    BEGIN
        INSERT INTO @Valores (Valor) VALUES (LTRIM(RTRIM(LEFT(@Texto, @Posicion - 1))))
        SET @Texto = SUBSTRING(@Texto, @Posicion + LEN(@Separador), LEN(@Texto))
        SET @Posicion = CHARINDEX(@Separador, @Texto)
    END
    IF LEN(@Texto) > 0
        INSERT INTO @Valores (Valor) VALUES (LTRIM(RTRIM(@Texto)))
    RETURN
END");
        }

        public DataTable getSchemaDistinct()
        {
            return Query("SELECT DISTINCT TABLE_SCHEMA FROM INFORMATION_SCHEMA.TABLES ORDER BY TABLE_SCHEMA");
        }

        /// <summary>
        /// Pasa la tabla del esquema dado al esquema dbo.
        /// </summary>
        public int Cambiar_A_dbo(string SchemaOld, string Tabla)
        {
            return Execute("DECLARE @sql NVARCHAR(MAX) = N'ALTER SCHEMA dbo TRANSFER ' + QUOTENAME(@esquema) + N'.' + QUOTENAME(@tabla); EXEC sp_executesql @sql",
                new SqlParameter("@esquema", SchemaOld ?? string.Empty), new SqlParameter("@tabla", Tabla ?? string.Empty));
        }

        #endregion

        #region UTILERIAS

        private string TableName
        {
            get { return GetTable(BookName); }
        }

        private string GetTable(string Book)
        {
            CLS_MAESTRA oMaestra = new CLS_MAESTRA();
            oMaestra.ConnectionString = ConnectionString;
            string table = oMaestra.GetHeaderTableName(Book);
            if (string.IsNullOrEmpty(table))
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", Book));
            return table;
        }

        /// <summary>
        /// Columna de fecha del book con ese nombre; si no es una, la fecha de recepción.
        /// </summary>
        private static string DateColumn(string Campo)
        {
            string[] fechas = { CLS_Paper_Info.FielNames.ReceptionDate, CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP, CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP };
            return fechas.FirstOrDefault(f => f.Equals(Campo, StringComparison.OrdinalIgnoreCase)) ?? CLS_Paper_Info.FielNames.ReceptionDate;
        }

        private static string InList(string Column, string Values, string Prefix, List<SqlParameter> Parameters)
        {
            List<string> names = new List<string>();
            foreach (string value in (Values ?? string.Empty).Split(',').Select(v => v.Trim()).Where(v => v.Length > 0))
            {
                string name = Prefix + names.Count;
                names.Add(name);
                Parameters.Add(new SqlParameter(name, value));
            }
            return names.Count == 0 ? string.Empty : string.Format("{0} IN ({1})", Column, string.Join(",", names));
        }

        private DataTable Query(string Sql, params SqlParameter[] Parameters)
        {
            DataTable dt = new DataTable();
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand(Sql, connection))
            {
                command.Parameters.AddRange(Parameters);
                new SqlDataAdapter(command).Fill(dt);
            }
            return dt;
        }

        private int Count(string Sql, params SqlParameter[] Parameters)
        {
            return Convert.ToInt32(Query(Sql, Parameters).Rows[0][0]);
        }

        private int Execute(string Sql, params SqlParameter[] Parameters)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand(Sql, connection))
            {
                command.Parameters.AddRange(Parameters);
                connection.Open();
                return command.ExecuteNonQuery();
            }
        }

        #endregion
    }
}
