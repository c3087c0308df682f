// Paper: a row of the MaestraSAP book, with the columns CLS_Paper_BAL defines for it, is read into CLS_Paper_Info;
// the install creates that book, and a row's insert names its table and columns, with values that fit their types;
// a date the row does not have (a payment not made yet) goes as NULL.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class PaperTests
    {
        [Fact]
        public void ReadsTheDocumentFromTheColumnsOfTheMaestraSapBook()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            var paper = new CLS_Paper_BAL();
            var table = new DataTable();
            table.Columns.Add("NUM_DOC", typeof(int));
            foreach (var field in paper.GetFieldCollectionStructure())
                table.Columns.Add(field.FieldName);
            var row = table.Rows.Add(7);
            row["DocumentoSAP"] = "5100000123";
            row["DocDate"] = "2024-03-05";
            row["RFC"] = "BBB010101BBB";
            row["UUID"] = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01";
            row["Total"] = "116.50";
            row["PaymentUUID"] = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02";
            row["NumRegistroSAP"] = "1900000456";

            var info = paper.GetEntityObject(row);

            Assert.Equal(7, info.Id);
            Assert.Equal("5100000123", info.DocumentCode);
            Assert.Equal(new DateTime(2024, 3, 5), info.ReceptionDate);
            Assert.Equal("BBB010101BBB", info.VendorRFC);
            Assert.Equal("6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", info.CfdiUUID);
            Assert.Equal(116.50m, info.CfdiMontoTotal);
            Assert.Equal("6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02", info.PaymentUUID);
            Assert.Equal("1900000456", info.CfdiNumRegistroSAP);
        }

        [Fact]
        public void InsertNamesTheInstalledMaestraSapTableAndColumnsWithTypesThatFit()
        {
            var book = JobsEnvironment.InstalledBook(CLS_Paper_DAL.BookName);
            var info = new CLS_Paper_Info { DocumentCode = "5100000123", ReceptionDate = new DateTime(2024, 12, 2), VendorNumber = "100234", VendorName = "Proveedor SA de CV",
                VendorRFC = "BBB010101BBB", CfdiUUID = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", CfdiMontoTotal = 1160.50m, CfdiPaymentTerms = "Contado",
                CfdiNumRegistroSAP = "1900000456", CfdiFechaRegistroSAP = new DateTime(2024, 12, 2), PaymentUUID = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02",
                PaymentMontoTotal = 1160.50m, PaymentNumRegistroSAP = "1500000789", PaymentFechaRegistroSAP = new DateTime(2024, 12, 9), InvoiceDocNum = "4711" };
            var values = FieldValues(info);
            var types = new Dictionary<SqlDbType, string> { { SqlDbType.NVarChar, "varchar" }, { SqlDbType.Decimal, "numeric" }, { SqlDbType.DateTime, "datetime" } };

            using (var command = CLS_BookSql.BuildInsert(book.Book.HeaderTableName, values, FieldNames.ID, true))
            {
                Assert.StartsWith("INSERT INTO [MaestraSAP] (", command.CommandText);
                for (int i = 0; i < values.Count; i++)
                {
                    var field = book.Template.Fields.Single(f => f.FieldName == values[i].FieldName);
                    var value = command.Parameters["@p" + i];
                    Assert.Equal(types[value.SqlDbType], field.FieldType);
                    Assert.True(!(value.Value is string) || ((string)value.Value).Length <= field.Length, field.FieldName);
                }
            }
        }

        [Fact]
        public void InsertOfAnInvoiceWithNoPaymentYetStoresNoPaymentDate()
        {
            var book = JobsEnvironment.InstalledBook(CLS_Paper_DAL.BookName);
            var info = new CLS_Paper_Info { DocumentCode = "5100000124", ReceptionDate = new DateTime(2024, 12, 2), VendorRFC = "BBB010101BBB",
                CfdiUUID = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E03", CfdiMontoTotal = 1160.50m, CfdiNumRegistroSAP = "1900000457", CfdiFechaRegistroSAP = new DateTime(2024, 12, 3) };
            var values = FieldValues(info);

            using (var command = CLS_BookSql.BuildInsert(book.Book.HeaderTableName, values, FieldNames.ID, true))
            {
                Func<string, object> value = name => command.Parameters["@p" + values.FindIndex(f => f.FieldName == name)].Value;
                Assert.Equal(DBNull.Value, value(CLS_Paper_Info.FielNames.PaymentFechaRegistroSAP));
                Assert.Equal(new DateTime(2024, 12, 3), value(CLS_Paper_Info.FielNames.CfdiFechaRegistroSAP));
                Assert.Equal(1160.50m, value(CLS_Paper_Info.FielNames.CfdiMontoTotal));
            }
        }

        private static List<CLS_FieldValues> FieldValues(CLS_Paper_Info info)
        {
            return (List<CLS_FieldValues>)typeof(CLS_Paper_DAL).GetMethod("GetFieldValues", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(new CLS_Paper_DAL(), new object[] { info });
        }
    }
}
