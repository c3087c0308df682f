using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Acceso a datos de las conciliaciones manuales de complementos de pago (book ConciliacionManualREP:
    /// encabezado por pago, detalle por factura).
    /// </summary>
    public class CLS_ConciliacionManualREP_DAL
    {
        public const string BookName = "ConciliacionManualREP";

        public CLS_ConciliacionManualREP_DAL()
        {
            if (!string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        public string ConnectionString { get; set; }

        public CLS_ConciliacionManualREP_Info GetEntityObjectByNoDocumentoPago(string NoDocumentoPago, string UUID, string Accion)
        {
            string headerTableName = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(headerTableName))
            {
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }

            DataTable dt = new DataTable();
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand(string.Format("SELECT TOP 1 * FROM {0} WHERE {1} = @noDocumento AND {2} = @uuid AND {3} = @accion ORDER BY {4} DESC", headerTableName,
                CLS_ConciliacionManualREP_Info.FieldNames.NoDocumentoPago, CLS_ConciliacionManualREP_Info.FieldNames.UUID, CLS_ConciliacionManualREP_Info.FieldNames.Accion, CLS_ConciliacionManualREP_Info.FieldNames.Id), connection))
            {
                command.Parameters.AddWithValue("@noDocumento", NoDocumentoPago ?? string.Empty);
                command.Parameters.AddWithValue("@uuid", UUID ?? string.Empty);
                command.Parameters.AddWithValue("@accion", Accion ?? string.Empty);
                new SqlDataAdapter(command).Fill(dt);
            }

            if (dt.Rows.Count == 0)
            {
                return null;
            }

            DataRow row = dt.Rows[0];
            return new CLS_ConciliacionManualREP_Info
            {
                Id = Convert.ToInt32(row[CLS_ConciliacionManualREP_Info.FieldNames.Id]),
                NoDocumentoPago = row[CLS_ConciliacionManualREP_Info.FieldNames.NoDocumentoPago].ToString(),
                UUID = row[CLS_ConciliacionManualREP_Info.FieldNames.UUID].ToString(),
                Descripcion = row[CLS_ConciliacionManualREP_Info.FieldNames.Descripcion].ToString(),
                MensajeAnterior = row[CLS_ConciliacionManualREP_Info.FieldNames.MensajeAnterior].ToString(),
                ErrorAnterior = row[CLS_ConciliacionManualREP_Info.FieldNames.ErrorAnterior].ToString(),
                Accion = row[CLS_ConciliacionManualREP_Info.FieldNames.Accion].ToString()
            };
        }

        public int Insert(CLS_ConciliacionManualREP_Info Entity)
        {
            List<CLS_FieldValues> header = new List<CLS_FieldValues>
            {
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.NoDocumentoPago, Entity.NoDocumentoPago, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.UUID, Entity.UUID, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.Descripcion, Entity.Descripcion, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.MensajeAnterior, Entity.MensajeAnterior, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.ErrorAnterior, Entity.ErrorAnterior, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_ConciliacionManualREP_Info.FieldNames.Accion, Entity.Accion, ModEnums.FieldType.Text)
            };

            List<List<CLS_FieldValues>> details = new List<List<CLS_FieldValues>>();
            foreach (CLS_ConciliacionManualFacturasREP_Info factura in Entity.Detalles ?? new List<CLS_ConciliacionManualFacturasREP_Info>())
            {
                details.Add(new List<CLS_FieldValues>
                {
                    new CLS_FieldValues(CLS_ConciliacionManualFacturasREP_Info.FieldNames.Mensaje, factura.Mensajes, ModEnums.FieldType.Text),
                    new CLS_FieldValues(CLS_ConciliacionManualFacturasREP_Info.FieldNames.Error, factura.Errores, ModEnums.FieldType.Text),
                    new CLS_FieldValues(CLS_ConciliacionManualFacturasREP_Info.FieldNames.FacturaUUID, factura.FacturaUUID, ModEnums.FieldType.Text)
                });
            }

            Entity.Id = Functions.InsertinBook(BookName, header, details, ConnectionString);
            return Entity.Id;
        }

        public int Delete(int Id)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            int result = 0;
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            {
                connection.Open();
                foreach (string table in new[] { maestra.GetDetailTableName(BookName), maestra.GetHeaderTableName(BookName) })
                {
                    if (string.IsNullOrEmpty(table))
                    {
                        continue;
                    }
                    using (SqlCommand command = new SqlCommand(string.Format("DELETE FROM {0} WHERE {1} = @id", table, CLS_ConciliacionManualREP_Info.FieldNames.Id), connection))
                    {
                        command.Parameters.AddWithValue("@id", Id);
                        result = command.ExecuteNonQuery();
                    }
                }
            }
            return result;
        }
    }
}
