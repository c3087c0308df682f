/*
 * Describes an import log as two plain data classes. CLS_BitacoraPaper_Info is one imported file
 * with its status, and CLS_BitacoraPaperDet_Info is one line within it, linked from the header
 * through the Detalles list. Both use a nested FielNames class whose constants match their
 * property names except Id, which maps to "NUM_DOC" and is backed by _NUM_DOC. No member validates
 * or derives anything, so the header's Procesado and error text are not computed from its lines.
 */
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    public class CLS_BitacoraPaperDet_Info
    {
        /// <summary>
        /// Id is "NUM_DOC" while every other constant matches its property name, so a property
        /// rename needs a matching edit here.
        /// </summary>
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string Linea = "Linea";
            public const string Origen = "Origen";
            public const string CfdiUUID = "CfdiUUID";
            public const string Importado = "Importado";
            public const string ErrorPaper = "ErrorPaper";
            public const string PaymentNumRegistroSAP = "PaymentNumRegistroSAP";
            public const string CFDINumRegistroSAP = "CFDINumRegistroSAP";
        }

        private int _NUM_DOC;
        /// <summary>
        /// A plain int defaulting to 0. Nothing here keeps line numbers unique or in sequence
        /// within a header.
        /// </summary>
        private int _Linea;
        private string _Origen;
        private string _CfdiUUID;
        /// <summary>
        /// Importado defaults to false and ErrorPaper to null. The two are set separately, so a
        /// line can carry both an error text and Importado true.
        /// </summary>
        private bool _Importado;
        private string _ErrorPaper;
        private string _PaymentNumRegistroSAP;
        private string _CFDINumRegistroSAP;

        public CLS_BitacoraPaperDet_Info() { }

        public int Id
        {
            get { return _NUM_DOC; }
            set { _NUM_DOC = value; }
        }

        public int Linea
        {
            get { return _Linea; }
            set { _Linea = value; }
        }

        public string Origen
        {
            get { return _Origen; }
            set { _Origen = value; }
        }

        public string CfdiUUID
        {
            get { return _CfdiUUID; }
            set { _CfdiUUID = value; }
        }

        public bool Importado
        {
            get { return _Importado; }
            set { _Importado = value; }
        }

        public string ErrorPaper
        {
            get { return _ErrorPaper; }
            set { _ErrorPaper = value; }
        }

        public string PaymentNumRegistroSAP
        {
            get { return _PaymentNumRegistroSAP; }
            set { _PaymentNumRegistroSAP = value; }
        }

        public string CFDINumRegistroSAP
        {
            get { return _CFDINumRegistroSAP; }
            set { _CFDINumRegistroSAP = value; }
        }
    }

    public class CLS_BitacoraPaper_Info
    {
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string FileName = "FileName";
            public const string FechaImportacion = "FechaImportacion";
            public const string UsuarioPaper = "UsuarioPaper";
            public const string Procesado = "Procesado";
            public const string ErrorImportacion = "ErrorImportacion";
        }

        private int _NUM_DOC;
        private string _FileName;
        /// <summary>
        /// Not nullable, so an unset import date reads as DateTime.MinValue rather than null.
        /// </summary>
        private DateTime _FechaImportacion;
        private string _UsuarioPaper;
        private bool _Procesado;
        private string _ErrorImportacion;
        /// <summary>
        /// Null until assigned, since the constructor creates no list. Callers must assign a list
        /// before calling Add, or a NullReferenceException follows.
        /// </summary>
        private List<CLS_BitacoraPaperDet_Info> _Detalles;

        public CLS_BitacoraPaper_Info() { }

        public int Id
        {
            get { return _NUM_DOC; }
            set { _NUM_DOC = value; }
        }

        public string FileName
        {
            get { return _FileName; }
            set { _FileName = value; }
        }

        public DateTime FechaImportacion
        {
            get { return _FechaImportacion; }
            set { _FechaImportacion = value; }
        }

        public string UsuarioPaper
        {
            get { return _UsuarioPaper; }
            set { _UsuarioPaper = value; }
        }

        public bool Procesado
        {
            get { return _Procesado; }
            set { _Procesado = value; }
        }

        public string ErrorImportacion
        {
            get { return _ErrorImportacion; }
            set { _ErrorImportacion = value; }
        }

        public List<CLS_BitacoraPaperDet_Info> Detalles
        {
            get { return _Detalles; }
            set { _Detalles = value; }
        }
    }
}
