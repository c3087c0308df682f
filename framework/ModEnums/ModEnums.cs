namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
{
    /// <summary>The eBook engine's enumerations and field names.</summary>
    public class ModEnums
    {
        /// <summary>Kind of a value written to a book: it decides the SQL type of its parameter.
        /// Every spelling the callers use is kept; the spellings of one kind share its value.</summary>
        public enum FieldType
        {
            // Text
            Text = 1, TEXT = Text, String = Text, STRING = Text, string_ = Text, AsString = Text, Cadena = Text,
            strTipo = Text, Varchar = Text, TYPE_TEXT = Text, NText = Text, Char = Text, caracter = Text, RFC = Text,
            TextField = Text, Key = Text, NoEncrypted = Text, PASSWORD = Text,
            // Whole numbers
            Integer = 2, Int = Integer, INT = Integer, Entero = Integer, intTipo = Integer, TYPE_INT = Integer,
            PrimaryKey = Integer,
            // Numbers with decimals
            Decimal = 3, Double = Decimal, Numeric = Decimal, numeric = Decimal, numerico = Decimal, NUMBER = Decimal,
            dblCantidad = Decimal, AsNumeric = Decimal, NumberField = Decimal, Money = Decimal,
            // Dates
            Date = 4, DATE = Date, date = Date, Fecha = Date, fecha = Date, dtmFecha = Date, AsDate = Date,
            DateField = Date,
            // Dates with time
            DateTime = 5, DATETIME = DateTime, DataTime = DateTime,
            // Yes / no
            TrueFalse = 6, Bool = TrueFalse, Boolean = TrueFalse, Lógico = TrueFalse
        }

        /// <summary>Values of the Deleted column of a book record.</summary>
        public enum DeletedField { Available = 0, Deleted = 1 }

        /// <summary>Values of the Captured column of a book record.</summary>
        public enum CapturedField { NoCaptured = 0, Captured = 1 }

        /// <summary>Values of the Activo column of a book record.</summary>
        public enum ActivoField { Inactivo = 0, Activo = 1 }

        /// <summary>Columns of the book of downloaded vouchers per day.</summary>
        public static class Fields
        {
            public const string Id = "Id";
            public const string Año = "Año";
            public const string Mes = "Mes";
            public const string Dia = "Dia";
            public const string TotalComprobantes = "TotalComprobantes";
            public const string Descargado = "Descargado";
            public const string FechaUltimoComprobante = "FechaUltimoComprobante";
            public const string SerieFolio = "SerieFolio";
            public const string TipoComprobante = "TipoComprobante";
        }

        /// <summary>Key column of the books of the AEBT family.</summary>
        public string FIELD_AEBT_PK { get { return "AEBT_PK"; } }
    }
}
