// The satellite's install of the general configuration: the book it creates is the one CLS_GeneralConfig_DAL reads and writes.
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.Classes;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class GeneralConfigTests
    {
        [Fact]
        public void InstallCreatesTheConfigurationBookWithTheColumnsAndTypesTheDalUses()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            GLOBAL.gUsuario = new CLS_USUARIO { Login = "admin" };

            var book = new CLS_GeneralConfig_BAL().GetBookStructure("AuditaNET");

            Assert.Equal(CLS_GeneralConfig_DAL.BookName, book.Book.Name);
            Assert.Equal(CLS_GeneralConfig_DAL.BookName, book.Book.HeaderTableName);
            string Type(string column) => book.Template.Fields.Single(f => f.FieldName == column).FieldType;
            Assert.Equal("int", Type("AuditaIntervalDays"));
            Assert.Equal("int", Type("AuditaDescargaAutomatica"));
            Assert.Equal("int", Type("AuditaDiasAntigüedad"));
            Assert.Equal("CheckBox", Type("AuditaVisualizarResumen"));
            Assert.Equal("Text", Type("AuditaRutaFacturasEmitidas"));
            Assert.Equal("Text", Type("OutputPath"));
        }
    }
}
