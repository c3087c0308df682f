/*
 * Holds one SAP paper record with the same identification, party, CFDI and payment data as
 * CLS_PaperB2B_Info. It adds a profit center, an invoice document number and a change reason.
 * Properties are bare get/set wrappers, so a new instance carries null strings, zero numbers and
 * DateTime.MinValue dates until filled. Unlike the B2B class, many FielNames constants here point
 * to different column names: DocumentCode to DocumentoSAP, VendorRFC to RFC, CfdiMontoTotal to
 * Total. Code that moves data between the two types must pair properties, not column names.
 * ColoresEstatus is a nested three-value enum.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper {
    public class CLS_Paper_Info {
        private int _id;
        private String _doccode;
        private DateTime _reception;
        private int _batchnumber;
        private String _compcode;
        private String _compname;
        private String _comprfc;
        private String _custnumber;
        private String _custname;
        private String _custrfc;
        private String _vendnumber;
        private String _vendname;
        private String _vendrfc;
        private String _cfdidoctype;
        private String _cfdiuuid;
        private decimal _cfdimonto;
        private String _cfdimoneda;
        private decimal _cfditipocambio;
        /// <summary>
        /// An int, so leading zeros from the source are not kept.
        /// </summary>
        private int _cfditaxcode;
        private String _cfditerminos;
        private String _cfdinumregsap;
        private DateTime _cfdifechareg;
        private String _paybanco;
        private String _payuuid;
        private decimal _paymonto;
        private String _paymoneda;
        private decimal _paytipocambio;
        private String _paynumregsap;
        private DateTime _payfechareg;
        private String _pc;
        private String _facnum;
        /// <summary>
        /// Free text with no length or content check.
        /// </summary>
        private String _motivocambio;

        public CLS_Paper_Info() { }

        public enum ColoresEstatus {
            Todos,
            Verde,
            Rojo
        }

        /// <summary>Columnas del book MaestraSAP (CLS_Paper_BAL.GetFieldCollectionStructure); los datos sin columna en él conservan su nombre.</summary>
        public class FielNames {
            public const String Id = "NUM_DOC";
            /// <summary>
            /// DocumentCode and ReceptionDate are read from DocumentoSAP and DocDate, so their
            /// property names do not appear as columns.
            /// </summary>
            public const String DocumentCode = "DocumentoSAP";
            public const String ReceptionDate = "DocDate";
            public const String BatchNumber = "BatchNumber";
            public const String CompanyCode = "CompanyCode";
            public const String CompanyName = "CompanyName";
            public const String CompanyRFC = "CompanyRFC";
            public const String CustomerNumber = "CustomerNumber";
            public const String CustomerName = "CustomerName";
            public const String CustomerRFC = "CustomerRFC";
            /// <summary>
            /// The three vendor properties take the names NumProveedor, RazonSocial and RFC, while
            /// the company and customer ones keep their own names.
            /// </summary>
            public const String VendorNumber = "NumProveedor";
            public const String VendorName = "RazonSocial";
            public const String VendorRFC = "RFC";
            public const String CfdiDocumentType = "CfdiDocumentType";
            /// <summary>
            /// CfdiUUID maps to the bare column UUID while PaymentUUID keeps its property name, so
            /// the column UUID carries the CFDI value.
            /// </summary>
            public const String CfdiUUID = "UUID";
            public const String CfdiMontoTotal = "Total";
            public const String CfdiMoneda = "CfdiMoneda";
            public const String CfdiTipodeCambio = "CfdiTipodecambio";
            public const String CfdiTaxCode = "CfdiTaxCode";
            public const String CfdiPaymentTerms = "Condicionespago";
            public const String CfdiNumRegistroSAP = "NumRegistroSAP";
            /// <summary>
            /// CfdiFechaRegistroSAP is read from CreationDate, and CfdiNumRegistroSAP from
            /// NumRegistroSAP without its Cfdi prefix.
            /// </summary>
            public const String CfdiFechaRegistroSAP = "CreationDate";
            public const String PaymentBanckName = "PaymentBanckName";
            public const String PaymentUUID = "PaymentUUID";
            public const String PaymentMontoTotal = "PaymentTotal";
            public const String PaymentMoneda = "PaymentMoneda";
            public const String PaymentTipodeCambio = "PaymentTipodeCambio";
            /// <summary>
            /// The payment registration number uses NumRegistroSecundario, not a Payment-prefixed
            /// name. It does not match the PaymentNumRegistroSAP column of CLS_PaperB2B_Info.
            /// </summary>
            public const String PaymentNumRegistroSAP = "NumRegistroSecundario";
            public const String PaymentFechaRegistroSAP = "PaymentFecha";
            public const String ProfitCenter = "ProfitCenter";
            /// <summary>
            /// InvoiceDocNum is read from DocNum and backed by _facnum.
            /// </summary>
            public const String InvoiceDocNum = "DocNum";
            /// <summary>
            /// MotivoCambio keeps its own name; it and ProfitCenter have no B2B counterpart.
            /// </summary>
            public const String MotivoCambio = "MotivoCambio";
        }


        public int Id {
            get { return _id; }
            set { _id= value; }
        }

        public String DocumentCode {
            get { return _doccode; }
            set { _doccode = value; }
        }

        /// <summary>
        /// A missing DocDate leaves DateTime.MinValue, since the field is not nullable.
        /// </summary>
        public DateTime ReceptionDate {
            get { return _reception; }
            set { _reception = value; }
        }

        public int BatchNumber {
            get { return _batchnumber; }
            set { _batchnumber = value; }
        }

        public String CompanyCode {
            get { return _compcode; }
            set { _compcode = value; }
        }

        public String CompanyName {
            get { return _compname; }
            set { _compname = value; }
        }

        public String CompanyRFC {
            get { return _comprfc; }
            set { _comprfc = value; }
        }

        public String CustomerNumber {
            get { return _custnumber; }
            set { _custnumber = value; }
        }

        public String CustomerName {
            get { return _custname; }
            set { _custname = value; }
        }

        public String CustomerRFC {
            get { return _custrfc; }
            set { _custrfc = value; }
        }

        public String VendorNumber {
            get { return _vendnumber; }
            set { _vendnumber = value; }
        }

        public String VendorName {
            get { return _vendname; }
            set { _vendname = value; }
        }

        public String VendorRFC {
            get { return _vendrfc; }
            set { _vendrfc = value; }
        }

        public String CfdiDocumentType {
            get { return _cfdidoctype; }
            set { _cfdidoctype = value; }
        }

        public String CfdiUUID {
            get { return _cfdiuuid; }
            set { _cfdiuuid = value; }
        }

        /// <summary>
        /// Read from the Total column, with no sign or range check.
        /// </summary>
        public decimal CfdiMontoTotal {
            get { return _cfdimonto; }
            set { _cfdimonto = value; }
        }

        public String CfdiMoneda {
            get { return _cfdimoneda; }
            set { _cfdimoneda = value; }
        }

        public decimal CfdiTipodeCambio {
            get { return _cfditipocambio; }
            set { _cfditipocambio = value; }
        }

        public int CfdiTaxCode {
            get { return _cfditaxcode; }
            set { _cfditaxcode = value; }
        }

        public String CfdiPaymentTerms {
            get { return _cfditerminos; }
            set { _cfditerminos = value; }
        }

        public String CfdiNumRegistroSAP {
            get { return _cfdinumregsap; }
            set { _cfdinumregsap = value; }
        }

        public DateTime CfdiFechaRegistroSAP {
            get { return _cfdifechareg; }
            set { _cfdifechareg = value; }
        }

        public String PaymentBanckName {
            get { return _paybanco; }
            set { _paybanco = value; }
        }

        public String PaymentUUID {
            get { return _payuuid; }
            set { _payuuid = value; }
        }

        public decimal PaymentMontoTotal {
            get { return _paymonto; }
            set { _paymonto = value; }
        }

        public String PaymentMoneda {
            get { return _paymoneda; }
            set { _paymoneda = value; }
        }

        public decimal PaymentTipodeCambio {
            get { return _paytipocambio; }
            set { _paytipocambio = value; }
        }

        public String PaymentNumRegistroSAP {
            get { return _paynumregsap; }
            set { _paynumregsap = value; }
        }

        public DateTime PaymentFechaRegistroSAP {
            get { return _payfechareg; }
            set { _payfechareg = value; }
        }

        public String ProfitCenter {
            get { return _pc; }
            set { _pc = value; }
        }

        public String InvoiceDocNum {
            get { return _facnum; }
            set { _facnum = value; }
        }

        public String MotivoCambio {
            get { return _motivocambio; }
            set { _motivocambio = value; }
        }
    }
}
