namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT
{
    using System.Xml.Serialization;
    using System.Collections.Generic;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class MonitorSAT
    {
        
        private MonitorSATConfiguracion configuracionField;
        
        private List<MonitorSATProyecto> proyectosField;
        
        private List<MonitorSATEnEsperaDeDescarga> esperandoDescargaField;
        
        private List<MonitorSATDescargando> descargandoField;
        
        private List<MonitorSATEnEsperaDeImportacion> esperandoImportacionField;
        
        private List<MonitorSATImportando> importandoField;

        public MonitorSAT()
        {
            if (this.Configuracion == null)
            {
                this.Configuracion = new MonitorSATConfiguracion();
                this.Configuracion.Frecuencia = 0;
                this.Configuracion.DescargasSimultaneas = 1;
                this.Configuracion.ImportacionesSimultaneas = 1;
                this.Configuracion.ImportacionesPorEmpresa = 1;
            }
        }

        public MonitorSATConfiguracion Configuracion
        {
            get
            {
                return this.configuracionField;
            }
            set
            {
                this.configuracionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("Proyecto", IsNullable=false)]
        public List<MonitorSATProyecto> Proyectos
        {
            get
            {
                return this.proyectosField;
            }
            set
            {
                this.proyectosField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("EnEsperaDescarga", IsNullable=false)]
        public List<MonitorSATEnEsperaDeDescarga> EnEsperaDescarga
        {
            get
            {
                return this.esperandoDescargaField;
            }
            set
            {
                this.esperandoDescargaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("Descargando", IsNullable=false)]
        public List<MonitorSATDescargando> Descargando
        {
            get
            {
                return this.descargandoField;
            }
            set
            {
                this.descargandoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("EnEsperaImportacion", IsNullable=false)]
        public List<MonitorSATEnEsperaDeImportacion> EnEsperaImportacion
        {
            get
            {
                return this.esperandoImportacionField;
            }
            set
            {
                this.esperandoImportacionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("Importando", IsNullable=false)]
        public List<MonitorSATImportando> Importando
        {
            get
            {
                return this.importandoField;
            }
            set
            {
                this.importandoField = value;
            }
        }
        #region Serialize/Deserialize

        /// <summary>
        /// Serializes current MonitorSAT object into an XML document
        /// </summary>
        /// <returns>string XML value</returns>
        public virtual string Serialize(System.Text.Encoding encoding)
        {
            System.IO.StreamReader streamReader = null;
            System.IO.MemoryStream memoryStream = null;
            System.Xml.XmlWriter xmlWriter = null;
            try
            {
                memoryStream = new System.IO.MemoryStream();
                System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
                settings.Encoding = encoding;
                xmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings);
                Serializer.Serialize(xmlWriter, this);
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                streamReader = new System.IO.StreamReader(memoryStream);
                return streamReader.ReadToEnd();
            }
            finally
            {
                if ((streamReader != null))
                {
                    streamReader.Dispose();
                }
                if ((memoryStream != null))
                {
                    memoryStream.Dispose();
                }
            }
        }

        /// <summary>
        /// Serializes current MonitorSAT object into an XML document
        /// </summary>
        /// <returns>string XML value</returns>
        public virtual string Serialize()
        {
            return this.Serialize(System.Text.Encoding.UTF8);
        }

        /// <summary>
        /// Deserializes workflow markup into an MonitorSAT object
        /// </summary>
        /// <param name="xml">string workflow markup to deserialize</param>
        /// <param name="obj">Output MonitorSAT object</param>
        /// <param name="exception">output Exception value if deserialize failed</param>
        /// <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        public static bool Deserialize(string xml, out MonitorSAT obj, out System.Exception exception)
        {
            exception = null;
            obj = null;
            try
            {
                obj = Deserialize(xml);
                return true;
            }
            catch (System.Exception ex)
            {
                exception = ex;
                return false;
            }
        }

        public static bool Deserialize(string xml, out MonitorSAT obj)
        {
            System.Exception exception = null;
            return Deserialize(xml, out obj, out exception);
        }

        public static MonitorSAT Deserialize(string xml)
        {
            System.IO.StringReader stringReader = null;
            try
            {
                stringReader = new System.IO.StringReader(xml);
                return ((MonitorSAT)(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader))));
            }
            finally
            {
                if ((stringReader != null))
                {
                    stringReader.Dispose();
                }
            }
        }

        /// <summary>
        /// Serializes current MonitorSAT object into file
        /// </summary>
        /// <param name="fileName">full path of outupt xml file</param>
        /// <param name="exception">output Exception value if failed</param>
        /// <returns>true if can serialize and save into file; otherwise, false</returns>
        public virtual bool SaveToFile(string fileName, System.Text.Encoding encoding, out System.Exception exception)
        {
            exception = null;
            try
            {
                SaveToFile(fileName, encoding);
                return true;
            }
            catch (System.Exception e)
            {
                exception = e;
                return false;
            }
        }

        public virtual bool SaveToFile(string fileName, out System.Exception exception)
        {
            return SaveToFile(fileName, System.Text.Encoding.UTF8, out exception);
        }

        public virtual void SaveToFile(string fileName)
        {
            SaveToFile(fileName, System.Text.Encoding.UTF8);
        }

        public virtual void SaveToFile(string fileName, System.Text.Encoding encoding)
        {
            System.IO.StreamWriter streamWriter = null;
            try
            {
                string xmlString = Serialize(encoding);
                streamWriter = new System.IO.StreamWriter(fileName, false, System.Text.Encoding.UTF8);
                streamWriter.WriteLine(xmlString);
                streamWriter.Close();
            }
            finally
            {
                if ((streamWriter != null))
                {
                    streamWriter.Dispose();
                }
            }
        }

        /// <summary>
        /// Deserializes xml markup file into an MonitorSAT object
        /// </summary>
        /// <param name="fileName">string xml file to load and deserialize</param>
        /// <param name="obj">Output MonitorSAT object</param>
        /// <param name="exception">output Exception value if deserialize failed</param>
        /// <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        public static bool LoadFromFile(string fileName, System.Text.Encoding encoding, out MonitorSAT obj, out System.Exception exception)
        {
            exception = null;
            obj = null;
            try
            {
                obj = LoadFromFile(fileName, encoding);
                return true;
            }
            catch (System.Exception ex)
            {
                exception = ex;
                return false;
            }
        }

        public static bool LoadFromFile(string fileName, out MonitorSAT obj, out System.Exception exception)
        {
            return LoadFromFile(fileName, System.Text.Encoding.UTF8, out obj, out exception);
        }

        public static bool LoadFromFile(string fileName, out MonitorSAT obj)
        {
            System.Exception exception = null;
            return LoadFromFile(fileName, out obj, out exception);
        }

        public static MonitorSAT LoadFromFile(string fileName)
        {
            return LoadFromFile(fileName, System.Text.Encoding.UTF8);
        }

        public static MonitorSAT LoadFromFile(string fileName, System.Text.Encoding encoding)
        {
            System.IO.FileStream file = null;
            System.IO.StreamReader sr = null;
            try
            {
                file = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                sr = new System.IO.StreamReader(file, encoding);
                string xmlString = sr.ReadToEnd();
                sr.Close();
                file.Close();
                return Deserialize(xmlString);
            }
            finally
            {
                if ((file != null))
                {
                    file.Dispose();
                }
                if ((sr != null))
                {
                    sr.Dispose();
                }
            }
        }

        #endregion Serialize/Deserialize
        
	    #region Standard Serializer

        private static System.Xml.Serialization.XmlSerializer sSerializer;

        /// <summary>
        /// Used to serialize/deserialize MonitorSAT
        /// </summary>
        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if ((sSerializer == null))
                {
                    sSerializer = new System.Xml.Serialization.XmlSerializer(typeof(MonitorSAT));
                }
                return sSerializer;
            }
        }
        #endregion

    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATConfiguracion {
        
        private int frecuenciaField;
        
        private int descargasSimultaneasField;
        
        private int importacionesSimultaneasField;
        
        private int importacionesPorEmpresaField;
        
        private int horasDeVidaField;

        public MonitorSATConfiguracion()
        {
        }

        public int Frecuencia {
            get {
                return this.frecuenciaField;
            }
            set {
                this.frecuenciaField = value;
            }
        }
        
        public int DescargasSimultaneas {
            get {
                return this.descargasSimultaneasField;
            }
            set {
                this.descargasSimultaneasField = value;
            }
        }
        
        public int ImportacionesSimultaneas {
            get {
                return this.importacionesSimultaneasField;
            }
            set {
                this.importacionesSimultaneasField = value;
            }
        }
        
        public int ImportacionesPorEmpresa {
            get {
                return this.importacionesPorEmpresaField;
            }
            set {
                this.importacionesPorEmpresaField = value;
            }
        }
        
        public int HorasDeVida {
            get {
                return this.horasDeVidaField;
            }
            set {
                this.horasDeVidaField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATDescargando {
        
        private int numDocSolicitudField;
        
        private string idSolicitudSATField;
        
        private int idProyectoField;
        

        public int NumDocSolicitud {
            get {
                return this.numDocSolicitudField;
            }
            set {
                this.numDocSolicitudField = value;
            }
        }
        
        public string IdSolicitudSAT {
            get {
                return this.idSolicitudSATField;
            }
            set {
                this.idSolicitudSATField = value;
            }
        }
        
        public int IdProyecto {
            get {
                return this.idProyectoField;
            }
            set {
                this.idProyectoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATEnEsperaDeDescarga {
        
        private int numDocSolicitudField;
        
        private string idSolicitudSATField;
        
        private int prioridadField;
        
        private int idProyectoField;

        public int NumDocSolicitud {
            get {
                return this.numDocSolicitudField;
            }
            set {
                this.numDocSolicitudField = value;
            }
        }
        
        public string IdSolicitudSAT {
            get {
                return this.idSolicitudSATField;
            }
            set {
                this.idSolicitudSATField = value;
            }
        }
        
        public int Prioridad {
            get {
                return this.prioridadField;
            }
            set {
                this.prioridadField = value;
            }
        }
        
        public int IdProyecto {
            get {
                return this.idProyectoField;
            }
            set {
                this.idProyectoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATEnEsperaDeImportacion {
        
        private int numDocSolicitudField;
        
        private string idSolicitudSATField;
        
        private int prioridadField;
        
        private int idProyectoField;
        

        public int NumDocSolicitud {
            get {
                return this.numDocSolicitudField;
            }
            set {
                this.numDocSolicitudField = value;
            }
        }
        
        public string IdSolicitudSAT {
            get {
                return this.idSolicitudSATField;
            }
            set {
                this.idSolicitudSATField = value;
            }
        }
        
        public int Prioridad {
            get {
                return this.prioridadField;
            }
            set {
                this.prioridadField = value;
            }
        }
        
        public int IdProyecto {
            get {
                return this.idProyectoField;
            }
            set {
                this.idProyectoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATImportando {
        
        private int numDocSolicitudField;
        
        private string idSolicitudSATField;
        
        private int idProyectoField;
        

        public int NumDocSolicitud {
            get {
                return this.numDocSolicitudField;
            }
            set {
                this.numDocSolicitudField = value;
            }
        }
        
        public string IdSolicitudSAT {
            get {
                return this.idSolicitudSATField;
            }
            set {
                this.idSolicitudSATField = value;
            }
        }
        
        public int IdProyecto {
            get {
                return this.idProyectoField;
            }
            set {
                this.idProyectoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class MonitorSATProyecto {
        
        private int idProyectoField;
        
        private string rFCEmpresaField;

        public int IdProyecto {
            get {
                return this.idProyectoField;
            }
            set {
                this.idProyectoField = value;
            }
        }
        
        public string RFCEmpresa {
            get {
                return this.rFCEmpresaField;
            }
            set {
                this.rFCEmpresaField = value;
            }
        }
    }


}
