// The AuditaNET satellite as Chk_Net installs it into a project: 002's CLS_AppExtAssemblyInfo lists this class and
// creates it to install or uninstall the satellite; the books it creates are the ones its business classes describe,
// and those of the SAT request, verification, download and daily CFDI DALs with the fields those DALs write and read.
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core
{
    public class CLS_AuditaNETAssemblyStructure : CLS_AssemblyStructure
    {
        public override string GetAssemblyName()
        {
            return "AuditaNET";
        }

        public override string GetAssemblyDescription()
        {
            return "Auditoría de comprobantes fiscales digitales (CFDI)";
        }

        protected override List<CLS_BookStructure> GetBooksStructure()
        {
            string name = GetAssemblyName();
            return new List<CLS_BookStructure>
            {
                new CLS_GeneralConfig_BAL().GetBookStructure(name),
                new CLS_SerieBAL().GetSeriesBookStructure(name),
                new BusinessLayer.Articulo69.CLS_Articulo69BAL().GetBookStructure(name),
                new BusinessLayer.Paper.CLS_Paper_BAL().GetBookStructure(name),
                Book(name, CLS_Solicitud_DAL.BookName, "Solicitudes de descarga masiva al SAT", "FechaSolicitud:TYPE_DATE", "FechaInicial:TYPE_DATE",
                    "FechaFinal:TYPE_DATE", "RFCSolicitante:TEXT", "RFCEmisor:TEXT", "RFCReceptor:TEXT", "TipoSolicitud:TEXT", "IdSolicitud:TEXT",
                    "CodEstatus:TEXT", "Mensaje:TEXT", "NumVerificaciones:INTEGER", "EstatusAuditaNET:INTEGER", "PrioridadEnCola:INTEGER",
                    "ImportClients:BOOLEAN", "ImportEmployes:BOOLEAN", "ImportProducts:BOOLEAN", "ImportSuppliers:BOOLEAN", "ImportEmployesProduct:BOOLEAN",
                    "ImportSuplierProduct:BOOLEAN", "Overwrite:BOOLEAN", "KeepFiles:BOOLEAN", "NumeroCFDIs:INTEGER", "VerReporte:BOOLEAN"),
                Book(name, CLS_Verificacion_DAL.BookName, "Verificaciones de las solicitudes al SAT", "IdSolicitud:TEXT", "RFCSolicitante:TEXT",
                    "IdsPaquete:TEXT", "NumeroCFDIs:INTEGER", "EstadoSolicitud:TEXT", "CodigoEstadoSolicitud:TEXT", "CodEstatus:TEXT", "Mensaje:TEXT",
                    "EstatusAuditaNET:INTEGER", "IdPaquete:TEXT:D"),
                Book(name, "LOC_REC_SAT", "Paquetes descargados del SAT", "IDSOLICITUD:TEXT", "RFCSOLICITANTE:TEXT", "IDPAQUETE:TEXT", "CODESTATUS:TEXT",
                    "MENSAJE:TEXT", "ESTATUSSATWS:INTEGER", "NOMBREZIP:TEXT", "RUTAZIP:TEXT"),
                Book(name, CLS_SatCfdiDiario_DAL.BookName, "Diario de CFDI del SAT", "Fecha:TYPE_DATE", "TipoComprobante:INTEGER", "Cantidad:INTEGER",
                    "MasQuinientos:BOOLEAN", "Estatus:INTEGER", "IdSolicitud:INTEGER", "Actualizado:TYPE_DATE")
            };
        }

        /// <summary>A book of a DAL: its fields as "Name:Type", a field of its detail as "Name:Type:D".</summary>
        private static CLS_BookStructure Book(string assemblyName, string bookName, string description, params string[] fields)
        {
            CLS_Template template = new CLS_Template { Description = bookName, Version = "1" };
            foreach (string field in fields)
            {
                string[] part = field.Split(':');
                template.Fields.Add(new CLS_Template_Fields { FieldName = part[0], Description = part[0], FieldType = part[1], SectionType = part.Length > 2 ? 'D' : 'E' });
            }
            CLS_BookInfo book = new CLS_BookInfo { Name = bookName, Description = description, HeaderTableName = bookName, InitialFolio = 1, ActualFolio = 1,
                LastUser = GLOBAL.gUsuario.Login, Status = CLS_BookInfo.eStatus.normal };
            return new CLS_BookStructure(assemblyName, book, template.Version, template);
        }
    }
}
