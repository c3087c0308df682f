using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Bitácora de importación de CFDI del SAT (book gBitacoraSAT).
    /// </summary>
    public class CLS_Bitacora_BAL
    {
        public const string BookName = "gBitacoraSAT";
        private readonly CLS_BitacoraSATFieldNames fieldNames = new CLS_BitacoraSATFieldNames();

        public string ConnectionString { get; set; } = GLOBAL.CONFIG.CONN_STRING_BOOK;

        /// <summary>
        /// Guarda el evento en la bitácora: lo inserta si no tiene identificador, si no lo actualiza. Devuelve su identificador.
        /// </summary>
        public int Save(CLS_BitacoraInfo BitacoraInfo)
        {
            if (BitacoraInfo == null)
            {
                throw new Exception("El evento de la bitácora no es válido.");
            }

            List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>
            {
                new CLS_FieldValues(fieldNames.FechaImportacion, BitacoraInfo.FechaImportacion.ToString(), ModEnums.FieldType.Date),
                new CLS_FieldValues(fieldNames.FileName, BitacoraInfo.FileName, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.FullFileName, BitacoraInfo.FullFileName, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.XML, BitacoraInfo.XML, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.Message, BitacoraInfo.Message, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.IdgMaestra, BitacoraInfo.IdgMaestra.ToString(), ModEnums.FieldType.Integer),
                new CLS_FieldValues(fieldNames.Origen, BitacoraInfo.Origen, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.Usuario, BitacoraInfo.Usuario, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.Evento, BitacoraInfo.Evento, ModEnums.FieldType.Text),
                new CLS_FieldValues(fieldNames.FechaDeEvento, BitacoraInfo.FechaDeEvento.ToString(), ModEnums.FieldType.Date),
                new CLS_FieldValues(fieldNames.SolicitudId, BitacoraInfo.SolicitudId.ToString(), ModEnums.FieldType.Integer)
            };

            if (BitacoraInfo.Id > 0)
            {
                Functions.UpdateinBook(BookName, fieldValues, null, BitacoraInfo.Id, ConnectionString);
            }
            else
            {
                BitacoraInfo.Id = Functions.InsertinBook(BookName, fieldValues, null, ConnectionString);
            }

            return BitacoraInfo.Id;
        }
    }
}
