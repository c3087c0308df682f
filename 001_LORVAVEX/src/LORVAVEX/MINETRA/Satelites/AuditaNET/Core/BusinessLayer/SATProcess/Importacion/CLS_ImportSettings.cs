/*
 * Holds the options for one import run as a mutable object. The constructor gives every option a
 * default. Callers then read or change each option through a property that stores and returns its
 * private field unchanged. By default the direction is Invoice, the method is WebService, all six
 * entity flags are on, KeepFiles and Overwrite are off, and both strings are empty. No option is
 * checked against another, so any combination can be set.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Class of import settings
    /// </summary>
    public class CLS_ImportSettings
    {
        /// <summary>
        /// Backing fields start at their type defaults (enum value 0, false, null) until the
        /// constructor assigns them.
        /// </summary>
        private DirectionType fcDirectionImport;

        private MethodImportType fcMethodImport;

        private bool fcFBClients;

        private bool fcFBSuppliers;
        
        private bool fcFBEmployees;
        
        private bool fcFBProducts;

        private bool fcFBProductSuppliers;

        private bool fcFBProductEmployees;

        private bool fcFBKeepFiles;

        private bool fcFBOverwrite;

        private string fcFBIdSolicitud;

        private string fcFBErrorFolder;

        /// <summary>
        /// Class Constructor
        /// </summary>
        public CLS_ImportSettings()
        {
            // Defaults are set through the properties; since each setter only stores its value,
            // this equals writing the fields directly.
            this.DirectionImport = DirectionType.Invoice;
            this.MethodImport = MethodImportType.WebService;
            this.Clients = true;
            this.Suppliers = true;
            this.Employees = true;
            this.Products = true;
            this.ProductSuppliers = true;
            this.ProductEmployees = true;
            this.KeepFiles = false;
            this.Overwrite = false;
            // Both strings start as string.Empty rather than null, so readers see an empty value
            // until a caller sets one; the setters still accept null.
            this.IdSolicitud = string.Empty;
            this.FolderErrorsDefault = string.Empty;
        }

        /// <summary>
        /// Enumeration of the types of invoices to be imported.
        /// </summary>
        public enum DirectionType
        {
            /// <summary>
            /// Implicit values: Invoice is 0 and Received is 1, so default(DirectionType) is
            /// Invoice; reordering the members changes the stored numbers.
            /// </summary>
            Invoice,
            Received
        }

        /// <summary>
        /// Enumeration of the import methods.
        /// </summary>
        public enum MethodImportType
        {
            /// <summary>
            /// WebService is 0, matching the value an unassigned field would hold.
            /// </summary>
            WebService,
            Scrapping
        }

        public DirectionType DirectionImport
        {
            get
            {
                return this.fcDirectionImport;
            }
            set
            {
                this.fcDirectionImport = value;
            }
        }

        public MethodImportType MethodImport
        {
            get
            {
                return this.fcMethodImport;
            }
            set
            {
                this.fcMethodImport = value;
            }
        }

        public bool Clients
        {
            get
            {
                return this.fcFBClients;
            }
            set
            {
                this.fcFBClients = value;
            }
        }

        public bool Suppliers
        {
            get
            {
                return this.fcFBSuppliers;
            }
            set
            {
                this.fcFBSuppliers = value;
            }
        }

        public bool Employees
        {
            get
            {
                return this.fcFBEmployees;
            }
            set
            {
                this.fcFBEmployees = value;
            }
        }

        public bool Products
        {
            get
            {
                return this.fcFBProducts;
            }
            set
            {
                this.fcFBProducts = value;
            }
        }

        /// <summary>
        /// Stored independently of Suppliers and Products, so setting this true while Suppliers is
        /// false is accepted as is.
        /// </summary>
        public bool ProductSuppliers
        {
            get
            {
                return this.fcFBProductSuppliers;
            }
            set
            {
                this.fcFBProductSuppliers = value;
            }
        }

        public bool ProductEmployees
        {
            get
            {
                return this.fcFBProductEmployees;
            }
            set
            {
                this.fcFBProductEmployees = value;
            }
        }

        public bool KeepFiles
        {
            get
            {
                return this.fcFBKeepFiles;
            }
            set
            {
                this.fcFBKeepFiles = value;
            }
        }

        /// <summary>
        /// Off by default, as is KeepFiles; the class only records the flag and does nothing with
        /// it itself.
        /// </summary>
        public bool Overwrite
        {
            get
            {
                return this.fcFBOverwrite;
            }
            set
            {
                this.fcFBOverwrite = value;
            }
        }

        public string IdSolicitud
        {
            get
            {
                return fcFBIdSolicitud;
            }
            set
            {
                fcFBIdSolicitud = value;
            }
        }

        /// <summary>
        /// Backed by fcFBErrorFolder; the property and field names differ, so search by the field
        /// name when tracing its uses.
        /// </summary>
        public string FolderErrorsDefault
        {
            get
            {
                return fcFBErrorFolder;
            }
            set
            {
                fcFBErrorFolder = value;
            }
        }
    }
}
