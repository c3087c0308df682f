// The AuditaNET satellite as Chk_Net installs it into a project: 002's CLS_AppExtAssemblyInfo lists this class and
// creates it to install or uninstall the satellite; the books it creates are the ones its business classes describe,
// and those of the SAT request, verification, download and daily CFDI, stored e.firma and ERP payment DALs with the fields
// those DALs write and read.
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
                    "MasQuinientos:BOOLEAN", "Estatus:INTEGER", "IdSolicitud:INTEGER", "Actualizado:TYPE_DATE"),
                Book(name, DataLayer.CLS_FielTemporal_DAL.BookName, "e.firma guardada", "RutaCertificado:TEXT", "RutaKey:TEXT", "RFC:TEXT",
                    "ClavePrivada:TYPE_PASSWORD", "ValidoDe:TYPE_DATE", "ValidoHasta:TYPE_DATE", "CertificadoSat:TYPE_ATTACHEDFILE", "LlavePrivadaSat:TYPE_ATTACHEDFILE"),
                Book(name, DataLayer.ERP.CLS_PagosERP_DAL.BookName, "Pagos del ERP", "Version:TEXT", "RFCEmisor:TEXT", "OrigenComprobante:TEXT",
                    "TipoComprobante:TEXT", "NoDocumentoPago:TEXT", "SeriePago:TEXT", "FolioPago:TEXT", "UUIDPago:TEXT", "ClaveProveedor:TEXT", "RFCProveedor:TEXT",
                    "RazonSocialProveedor:TEXT", "FechaPago:TYPE_DATE", "FormaPago:TEXT", "Moneda:TEXT", "TipoCambio:TYPE_NUMBER", "MontoPago:TYPE_NUMBER",
                    "FechaRegistro:TYPE_DATE", "SerieFactura:TEXT", "FolioFactura:TEXT", "UUIDFactura:TEXT", "FechaFacturacion:TYPE_DATE", "MonedaDR:TEXT",
                    "TipoCambioDR:TYPE_NUMBER", "Parcialidad:TEXT", "ImporteFactura:TYPE_NUMBER", "ImportePagado:TYPE_NUMBER", "SaldoFactura:TYPE_NUMBER",
                    "Departamento:TEXT", "ReferenciaERP:TEXT", "has_error:BOOLEAN", "MetodoPago:TEXT", "Comentarios:TEXT", "IDBOOK:INTEGER",
                    "LastEditedDate:TEXT", "LastEditedBy:TEXT", "Deleted:INTEGER", "Captured:INTEGER", "Activo:INTEGER"),
                Book(name, DataLayer.ERP.CLS_PagoConciliado_DAL.BookName, "Pagos del ERP conciliados con el SAT", "IdPago:INTEGER", "NoDocumentoPago:TEXT",
                    "RFCEmpresa:TEXT", "RFCEmpresaSAT:TEXT", "Clave:TEXT", "RFC:TEXT", "RazonSocial:TEXT", "FechaPago:TYPE_DATE", "FormaPago:TEXT", "Moneda:TEXT",
                    "TipoComprobante:TEXT", "OrigenComprobante:TEXT", "TipoCambio:TYPE_NUMBER", "MontoPago:TYPE_NUMBER", "SeriePago:TEXT", "FolioPago:TEXT",
                    "UUIDPago:TEXT", "RFCReceptorSAT:TEXT", "RFCEmisorSAT:TEXT", "NombreEmisorSAT:TEXT", "UUIDPagoSAT:TEXT", "FechaPagoSAT:TEXT",
                    "FechaFacturacionSAT:TEXT", "FechaTimbradoSAT:TEXT", "MonedaSAT:TEXT", "TipoCambioSAT:TYPE_NUMBER", "MontoPagoSAT:TYPE_NUMBER",
                    "ExisteSAT:BOOLEAN", "DatosCorrectos:BOOLEAN", "ExisteEmpresa:BOOLEAN", "Notificar:BOOLEAN", "CorreoProveedor:TEXT", "Plantillas:TEXT",
                    "Mensajes:TEXT", "ErroresPago:TEXT", "Obligatorio:BOOLEAN", "EstatusPagoSAT:BOOLEAN", "EstatuspagoERPEnSAT:BOOLEAN", "SustitucionPago:BOOLEAN",
                    "CambioEstatus:BOOLEAN", "PagoConciliadoManual:BOOLEAN", "IdPago:INTEGER:D", "NoDocumentoPago:TEXT:D", "IdCabecero:INTEGER:D",
                    "SerieFactura:TEXT:D", "FolioFactura:TEXT:D", "UUIDFactura:TEXT:D", "MonedaDR:TEXT:D", "TipoCambioDR:TYPE_NUMBER:D", "MetodoPago:TEXT:D",
                    "Parcialidad:TEXT:D", "Departamento:TEXT:D", "ReferenciaERP:TEXT:D", "FechaRegistro:TYPE_DATE:D", "FechaFacturacion:TYPE_DATE:D",
                    "ImporteFactura:TYPE_NUMBER:D", "ImportePagado:TYPE_NUMBER:D", "SaldoFactura:TYPE_NUMBER:D", "Comentarios:TEXT:D", "UUIDFacturaSAT:TEXT:D",
                    "MetodoPagoSAT:TEXT:D", "MonedaDRSAT:TEXT:D", "TipoCambioDRSAT:TYPE_NUMBER:D", "ImportePagadoSAT:TYPE_NUMBER:D",
                    "ImporteFacturaSAT:TYPE_NUMBER:D", "DiferenciaFactura:TYPE_NUMBER:D", "DiferenciaPago:TYPE_NUMBER:D", "ExisteSAT:BOOLEAN:D",
                    "DatosCorrectos:BOOLEAN:D", "ExisteEmpresa:BOOLEAN:D", "Existe:BOOLEAN:D", "Notificado:BOOLEAN:D", "Mensajes:TEXT:D", "Errores:TEXT:D",
                    "MensajesDetalle:TEXT:D", "Obligatorio:BOOLEAN:D", "EstatusFacturaSAT:BOOLEAN:D", "EstatusFacturaERPEnSAT:BOOLEAN:D",
                    "SustitucionFactura:BOOLEAN:D", "TipoError:TEXT:D", "FacturaConciliadoManual:BOOLEAN:D"),
                Book(name, DataLayer.ERP.CLS_ConciliacionManualREP_DAL.BookName, "Conciliaciones manuales de complementos de pago", "NoDocumentoPago:TEXT",
                    "UUID:TEXT", "Descripcion:TEXT", "MensajeAnterior:TEXT", "ErrorAnterior:TEXT", "Accion:TEXT", "Mensaje:TEXT:D", "Error:TEXT:D", "FacturaUUID:TEXT:D")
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
