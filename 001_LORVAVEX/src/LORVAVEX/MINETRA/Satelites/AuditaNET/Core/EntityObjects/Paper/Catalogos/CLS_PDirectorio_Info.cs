/*
 * Holds one record of contact and location text, exposed as plain settable properties, and a
 * nested constant class giving the column name for each property. Nothing is checked or derived.
 * Every string stays null and Id stays 0 until a caller assigns it, and no property depends on
 * another, so they can be set in any order.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// Información del PDirectorio.
    /// </summary>
    public class CLS_PDirectorio_Info
    {
        /// <summary>
        /// Crea un nuevo objeto.
        /// </summary>
        public CLS_PDirectorio_Info()
        {
        }
        /// <summary>
        /// Backs Id, whose column name in FielNames is NUM_DOC, so here the property name and the
        /// column name differ, unlike the other properties.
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
        /// <summary>
        /// NivelDeEscalacion is kept as a string, so any ordering of its values is by text, not by
        /// number; compared ordinally, 10 sorts before 2.
        /// </summary>
        private string nivelDeEscalacion;
        public string NivelDeEscalacion
        {
            get { return nivelDeEscalacion; }
            set { nivelDeEscalacion = value; }
        }
        /// <summary>
        /// ProfitCenterMX20 and ProfitCenterMX16 are independent values; setting one never fills or
        /// checks the other.
        /// </summary>
        private string profitCenterMX20;
        public string ProfitCenterMX20
        {
            get { return profitCenterMX20; }
            set { profitCenterMX20 = value; }
        }
        private string profitCenterMX16;
        public string ProfitCenterMX16
        {
            get { return profitCenterMX16; }
            set { profitCenterMX16 = value; }
        }
        private string planta;
        public string Planta
        {
            get { return planta; }
            set { planta = value; }
        }
        /// <summary>
        /// Contacto, Telefono and Correo are stored exactly as given, with no format check, so an
        /// empty string and null stay distinct.
        /// </summary>
        private string contacto;
        public string Contacto
        {
            get { return contacto; }
            set { contacto = value; }
        }
        private string telefono;
        public string Telefono
        {
            get { return telefono; }
            set { telefono = value; }
        }
        private string correo;
        public string Correo
        {
            get { return correo; }
            set { correo = value; }
        }

        /// <summary>
        /// The nested class is spelled FielNames, so code that looks up these column constants must
        /// use that name. Each constant's text equals its property name, except Id.
        /// </summary>
        public class FielNames
        {
            /// <summary>
            /// Id.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// NivelDeEscalacion.
            /// </summary>
            public const string NivelDeEscalacion = "NivelDeEscalacion";
            /// <summary>
            /// ProfitCenterMX20.
            /// </summary>
            public const string ProfitCenterMX20 = "ProfitCenterMX20";
            /// <summary>
            /// ProfitCenterMX16.
            /// </summary>
            public const string ProfitCenterMX16 = "ProfitCenterMX16";
            /// <summary>
            /// Planta.
            /// </summary>
            public const string Planta = "Planta";
            /// <summary>
            /// Contacto.
            /// </summary>
            public const string Contacto = "Contacto";
            /// <summary>
            /// Telefono.
            /// </summary>
            public const string Telefono = "Telefono";
            /// <summary>
            /// Correo.
            /// </summary>
            public const string Correo = "Correo";
        }
    }
}
