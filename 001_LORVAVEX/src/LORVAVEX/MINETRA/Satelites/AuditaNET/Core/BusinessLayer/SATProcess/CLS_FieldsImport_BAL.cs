using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Campos a importar por producto: qué book origen del conjunto importado va a qué book destino y con qué campos
    /// (book FieldsImport: encabezado por book, detalle por campo).
    /// </summary>
    public class CLS_FieldsImport_BAL
    {
        public const string BookName = "FieldsImport";

        public string ConnectionString { get; set; } = GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>
        /// Obtiene los books, con el detalle de sus campos, configurados para el producto.
        /// </summary>
        public List<CLS_FieldsImport_Info> GetFieldsByProduct(string Producto)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string headerTableName = maestra.GetHeaderTableName(BookName);
            string detailTableName = maestra.GetDetailTableName(BookName);

            if (string.IsNullOrEmpty(headerTableName) || string.IsNullOrEmpty(detailTableName))
            {
                throw new Exception(string.Format("No encontré las tablas del book [{0}].", BookName));
            }

            List<CLS_FieldsImport_Info> fields = new List<CLS_FieldsImport_Info>();
            DataTable header = new DataTable();
            DataTable detail = new DataTable();

            using (SqlConnection connection = new SqlConnection(ConnectionString))
            {
                SqlCommand command = new SqlCommand(string.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = @producto ORDER BY {1}",
                    headerTableName, CLS_FieldsImport_Info.FieldNames.Id, CLS_FieldsImport_Info.FieldNames.Producto), connection);
                command.Parameters.AddWithValue("@producto", Producto ?? string.Empty);
                new SqlDataAdapter(command).Fill(header);

                command = new SqlCommand(string.Format("SELECT D.* FROM {0} D INNER JOIN {1} H ON H.{2} = D.{2} WHERE H.{3} = @producto",
                    detailTableName, headerTableName, CLS_FieldsImport_Info.FieldNames.Id, CLS_FieldsImport_Info.FieldNames.Producto), connection);
                command.Parameters.AddWithValue("@producto", Producto ?? string.Empty);
                new SqlDataAdapter(command).Fill(detail);
            }

            foreach (DataRow row in header.Rows)
            {
                CLS_FieldsImport_Info info = new CLS_FieldsImport_Info
                {
                    Id = Convert.ToInt32(row[CLS_FieldsImport_Info.FieldNames.Id]),
                    Producto = row[CLS_FieldsImport_Info.FieldNames.Producto].ToString(),
                    BookOrigen = row[CLS_FieldsImport_Info.FieldNames.BookOrigen].ToString(),
                    BookDestino = row[CLS_FieldsImport_Info.FieldNames.BookDestino].ToString(),
                    BookDestinoInterno = row[CLS_FieldsImport_Info.FieldNames.BookDestinoInterno].ToString(),
                    Detalle = new List<CLS_FieldsImportDetail_Info>()
                };

                foreach (DataRow field in detail.Select(string.Format("{0} = {1}", CLS_FieldsImport_Info.FieldNames.Id, info.Id)))
                {
                    info.Detalle.Add(new CLS_FieldsImportDetail_Info
                    {
                        CampoOrigen = field[CLS_FieldsImportDetail_Info.FieldNames.CampoOrigen].ToString(),
                        CampoDestino = field[CLS_FieldsImportDetail_Info.FieldNames.CampoDestino].ToString(),
                        TipoCampo = field[CLS_FieldsImportDetail_Info.FieldNames.TipoCampo].ToString(),
                        Parametro = field[CLS_FieldsImportDetail_Info.FieldNames.Parametro].ToString()
                    });
                }

                fields.Add(info);
            }

            return fields;
        }
    }
}
