/*
 * Carries one supplier record: an identifier, name, address, tax, telephone and email strings,
 * plus a tax-ID type kept as text beside an enum of its two kinds. A nested constant class
 * supplies the column name for each property. All members are plain get/set pairs with no
 * validation, so every string is null and Id is 0 until assigned. The properties can be filled in
 * any order, and none is computed from another.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// Información del Proveedor en Paper.
    /// </summary>
    public class CLS_PProveedores_Info
    {
        /// <summary>
        /// Crea un nuevo objeto.
        /// </summary>
        public CLS_PProveedores_Info()
        {
        }
        /// <summary>
        /// Backs Id, whose column name in FielNames is NUM_DOC rather than Id.
        /// </summary>
        private int num_doc;
        /// <summary>
        /// Obtiene o establece el identificador.
        /// </summary>
        public int Id
        {
            get { return num_doc; }
            set { num_doc = value; }
        }
        private string vendor;
        public string Vendor
        {
            get { return vendor; }
            set { vendor = value; }
        }
        private string country;
        public string Country
        {
            get { return country; }
            set { country = value; }
        }
        private string name;
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        /// <summary>
        /// Name2 is a separate field from Name. Nothing joins or trims them, so text spread over
        /// both is read back only as two separate values.
        /// </summary>
        private string name2;
        public string Name2
        {
            get { return name2; }
            set { name2 = value; }
        }
        private string city;
        public string City
        {
            get { return city; }
            set { city = value; }
        }
        private string postalCode;
        public string PostalCode
        {
            get { return postalCode; }
            set { postalCode = value; }
        }
        private string street;
        public string Street
        {
            get { return street; }
            set { street = value; }
        }
        /// <summary>
        /// TaxNumber1, TaxNumber2 and VATRegNo are stored side by side with no cross-check, so they
        /// may hold equal, differing or null values at the same time.
        /// </summary>
        private string taxNumber1;
        public string TaxNumber1
        {
            get { return taxNumber1; }
            set { taxNumber1 = value; }
        }
        private string taxNumber2;
        public string TaxNumber2
        {
            get { return taxNumber2; }
            set { taxNumber2 = value; }
        }
        private string telephone1;
        public string Telephone1
        {
            get { return telephone1; }
            set { telephone1 = value; }
        }
        private string vatRegNo;
        public string VATRegNo
        {
            get { return vatRegNo; }
            set { vatRegNo = value; }
        }
        /// <summary>
        /// Email is stored as given; no format check happens on set.
        /// </summary>
        private string email;
        public string Email
        {
            get { return email; }
            set { email = value; }
        }

        /// <summary>
        /// Tipo de RFC.
        /// </summary>
        public enum TiposRFCP
        {
            /// <summary>
            /// Extranjero.
            /// </summary>
            Foreign,
            /// <summary>
            /// Nacional.
            /// </summary>
            National
        }

        /// <summary>
        /// TipoRFC is a string even though TiposRFCP lists the two kinds, and nothing here converts
        /// between them. A caller must do the mapping itself; for example,
        /// TiposRFCP.National.ToString() gives National. Any other text, including null or empty,
        /// is accepted unchanged.
        /// </summary>
        private string tipoRFC;
        public string TipoRFC
        {
            get { return tipoRFC; }
            set { tipoRFC = value; }
        }

        /// <summary>
        /// Define los nombres de los campos.
        /// </summary>
        public class FielNames
        {
            /// <summary>
            /// Id.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// Vendor.
            /// </summary>
            public const string Vendor = "Vendor";
            /// <summary>
            /// Country.
            /// </summary>
            public const string Country = "Country";
            /// <summary>
            /// Name.
            /// </summary>
            public const string Name = "Name";
            /// <summary>
            /// Name2.
            /// </summary>
            public const string Name2 = "Name2";
            /// <summary>
            /// City.
            /// </summary>
            public const string City = "City";
            /// <summary>
            /// PostalCode.
            /// </summary>
            public const string PostalCode = "PostalCode";
            /// <summary>
            /// Street.
            /// </summary>
            public const string Street = "Street";
            /// <summary>
            /// TaxNumber1.
            /// </summary>
            public const string TaxNumber1 = "TaxNumber1";
            /// <summary>
            /// TaxNumber2.
            /// </summary>
            public const string TaxNumber2 = "TaxNumber2";
            /// <summary>
            /// Telephone1.
            /// </summary>
            public const string Telephone1 = "Telephone1";
            /// <summary>
            /// VATRegNo.
            /// </summary>
            public const string VATRegNo = "VATRegNo";
            /// <summary>
            /// Email.
            /// </summary>
            public const string Email = "Email";
            /// <summary>
            /// TipoRFC.
            /// </summary>
            public const string TipoRFC = "TipoRFC";
        }
    }
}
