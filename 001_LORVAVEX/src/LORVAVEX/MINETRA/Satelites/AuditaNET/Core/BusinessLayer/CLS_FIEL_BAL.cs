/*
 * Builds the signing credential record from the stored temporary certificate row. It reads the
 * row, copies its password and RFC, then loads the certificate and private-key attachments from
 * the book's stored files. GetPfx runs that same path and asks the resulting record for a PFX.
 * Both methods return null on any failure, including a missing row, instead of throwing.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core;
 

using System.Windows.Forms;
using System.Security.Cryptography;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_FIEL_BAL
    {
        public CLS_FIEL_BAL() { }
        public CLS_FIEL_Info GetFiel()
        {
            try
            {
                CLS_FielTemporalInfo FIELTemporalInfo = null;
                FIELTemporalInfo = new CLS_FielTemporal_BAL().GetFIELInfo();
                //Si no encontre un registro entonces error
                if (FIELTemporalInfo == null)
                {
                    // This is caught by the catch below, so callers receive null, never this
                    // message.
                    throw new Exception("Error al obtener la información del certificado por definir. Posiblemente no ha sido definido el certificado a utilizar.");
                }

                CLS_FIEL_Info FIELInfo = new CLS_FIEL_Info()
                {
                    Password = FIELTemporalInfo.ClavePrivada,
                    RFC = FIELTemporalInfo.RFC
                };


                CLS_Book BookBLL = new CLS_Book();
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                // The book record supplies the Id that the attachment lookup needs, together with
                // the book name and the row Id.
                BookInfo = BookBLL.GetBook(CLS_FielTemporal_DAL.BookName);
                CLS_FileFieldAttachmentBAL FileFieldAttachmentBAL = new CLS_FileFieldAttachmentBAL();
                // These field names match the attachment fields defined in
                // CLS_FielTemporal_BAL.GetFieldCollectionStructure, "CertificadoSat" for the .cer
                // and "LlavePrivadaSat" for the key.
                FIELInfo.DataCer = FileFieldAttachmentBAL.GetFileData(BookInfo.Id, CLS_FielTemporal_DAL.BookName, FIELTemporalInfo.Id, "CertificadoSat");
                FIELInfo.DataKey = FileFieldAttachmentBAL.GetFileData(BookInfo.Id, CLS_FielTemporal_DAL.BookName, FIELTemporalInfo.Id, "LlavePrivadaSat");

                return FIELInfo;
            }
            catch { return null; }
        }

        /// <summary>
        /// Returns null both when GetFiel yields null and when building the PFX throws.
        /// </summary>
        public CLS_FIEL_Info.PFX GetPfx()
        {
            try
            {
                CLS_FIEL_Info FIELInfo = GetFiel();
                if (FIELInfo != null)
                {
                    return FIELInfo.GetPfx();
                }

                return null;
            }
            catch { return null; }
        }
    }

}
