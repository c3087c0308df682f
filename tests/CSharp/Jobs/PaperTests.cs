// Paper: a row of the MaestraSAP book, with the columns CLS_Paper_BAL defines for it, is read into CLS_Paper_Info.
using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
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
    }
}
