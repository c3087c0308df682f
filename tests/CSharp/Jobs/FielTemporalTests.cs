// The stored e.firma: the install creates the book Aud_FielTemporal, whose record CLS_FielTemporal_DAL saves and reads
// and whose attached files CLS_FIEL_BAL takes the certificate and key from.
using System;
using System.Linq;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class FielTemporalTests
    {
        [Fact]
        public void TheDalReadsTheEFirmaFromTheColumnsTheInstallCreates()
        {
            var book = JobsEnvironment.InstalledBook(CLS_FielTemporal_DAL.BookName);
            var row = JobsEnvironment.HeaderTable(book).NewRow();
            row[FieldNames.ID] = 4;
            row["RutaCertificado"] = "/fiel/aaa.cer";
            row["RutaKey"] = "/fiel/aaa.key";
            row["RFC"] = "AAA010101AAA";
            row["ClavePrivada"] = "12345678a";
            row["ValidoDe"] = "2024-01-02";
            row["ValidoHasta"] = "2028-01-02";

            var fiel = (CLS_FielTemporalInfo)typeof(CLS_FielTemporal_DAL).GetMethod("SetFielInfo", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(new CLS_FielTemporal_DAL(), new object[] { row });

            Assert.Equal(CLS_FielTemporal_DAL.BookName, book.Book.HeaderTableName);
            Assert.Equal(new object[] { 4, "/fiel/aaa.cer", "/fiel/aaa.key", "AAA010101AAA", "12345678a", new DateTime(2024, 1, 2), new DateTime(2028, 1, 2) },
                new object[] { fiel.Id, fiel.RutaCertificado, fiel.RutaKey, fiel.RFC, fiel.ClavePrivada, fiel.ValidoDe, fiel.ValidoHasta });
            Assert.All(new[] { "CertificadoSat", "LlavePrivadaSat" }, file => Assert.Equal("TYPE_ATTACHEDFILE", book.Template.Fields.Single(f => f.FieldName == file).FieldType));
        }
    }
}
