using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// XML con los datos para configurar la consulta de los datos.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
	[System.SerializableAttribute()]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
	[System.Diagnostics.DebuggerStepThroughAttribute]
	public class CLS_ExternalTable_Info {
        /// <summary>
        /// Serializador
        /// </summary>
        private static System.Xml.Serialization.XmlSerializer sSerializer;

        /// <summary>
        /// Configuración del servidor de Base de Datos - Una por Servidor.
        /// </summary>
        private System.Collections.Generic.List<CLS_ExternalTable_InfoServerConfig> serverConfigField =
                new System.Collections.Generic.List<CLS_ExternalTable_InfoServerConfig>();

        /// <summary>
        /// Campos con la configuración del mapeo de campos de la tabla externa para los datos que se guardan.
        /// </summary>
        private List<CLS_ExternalTable_InfoBindingFields> bindingFieldsField =
                new System.Collections.Generic.List<CLS_ExternalTable_InfoBindingFields>();

        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_ExternalTable_Info.
        /// </summary>
        public CLS_ExternalTable_Info() { }

        /// <summary>
        /// Configuración del servidor de Base de Datos - Una por Servidor.
        /// </summary>
        [System.Xml.Serialization.XmlElement("ServerConfig", typeof(CLS_ExternalTable_InfoServerConfig), Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public  List<CLS_ExternalTable_InfoServerConfig> ServerConfig
        {
            get { return serverConfigField; }
            set { serverConfigField = value; }
        }

        /// <summary>
        /// Campos con la configuración del mapeo de campos de la tabla externa para los datos que se guardan.
        /// </summary>
        [System.Xml.Serialization.XmlElement("BindingFields", typeof(CLS_ExternalTable_InfoBindingFields), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public List<CLS_ExternalTable_InfoBindingFields> BindingFields
        {
            get { return bindingFieldsField; }
            set { bindingFieldsField = value; }
        }

        /// <summary>
        /// Regresa el serializador actual.
        /// </summary>
        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if (sSerializer == null)
                    sSerializer = new System.Xml.Serialization.XmlSerializer(typeof(CLS_ExternalTable_Info));
                return sSerializer;
            }
        }

		/// <summary>
		/// Serializes current CLS_ExternalTable_Info object into an XML document
		/// </summary>
		/// <returns>string XML value</returns>
		public virtual string Serialize(System.Text.Encoding encoding)
		{
			System.IO.StreamReader streamReader = null;
			System.IO.MemoryStream memoryStream = null;
			try 
			{ 
				memoryStream = new System.IO.MemoryStream(); 
                System.Xml.XmlWriterSettings xws = new System.Xml.XmlWriterSettings();
                xws.Encoding = encoding;
                System.Xml.XmlWriter xw = System.Xml.XmlWriter.Create(memoryStream, xws);
				Serializer.Serialize(xw, this);
				memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
 
				streamReader = new System.IO.StreamReader(memoryStream);
				return streamReader.ReadToEnd();
			}
			finally 
			{                 
				if (streamReader != null)
					streamReader.Dispose();

				if (memoryStream != null)
					memoryStream.Dispose();
			}	
		}
 
		/// <summary>
		/// Deserializes workflow markup into an CLS_ExternalTable_Info object
		/// </summary>
		/// <param name="xml">string workflow markup to deserialize</param>
		/// <param name="obj">Output CLS_ExternalTable_Info object</param>
		/// <param name="exception">output Exception value if deserialize failed</param>
		/// <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
		public static bool Deserialize(string xml, out CLS_ExternalTable_Info obj, out System.Exception exception)
		{
			exception = null;
			obj = null;
			try
			{
				obj = Deserialize(xml);
				return true;
			}
			catch(System.Exception ex)
			{
				exception = ex;
				return false;
			}
		}
 
		public static bool Deserialize(string xml, out CLS_ExternalTable_Info obj)
		{
			System.Exception exception = null;
			return Deserialize(xml, out obj, out exception);
		}
 
		public static CLS_ExternalTable_Info Deserialize(string xml)
		{
			System.IO.StringReader stringReader = null;
			try 
			{ 
				stringReader = new System.IO.StringReader(xml);
                return ((CLS_ExternalTable_Info)(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader))));
			}
			finally 
			{ 
				if (stringReader != null) stringReader.Dispose(); 
			}
		}

        /// <summary>
        /// Serializes current CLS_ExternalTable_Info object into an XML document using UTF8
        /// </summary>
        /// <returns>string XML value</returns>
        public virtual string Serialize()
        {
            return Serialize(System.Text.Encoding.UTF8);
        }
 
		/// <summary>
		/// Serializes current CLS_ExternalTable_Info object into file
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

        /// <summary>
        /// Serializes current CLS_ExternalTable_Info object into file using UTF8
        /// </summary>
        /// <param name="fileName">full path of outupt xml file</param>
        public virtual void SaveToFile(string fileName)
        {
            SaveToFile(fileName, System.Text.Encoding.UTF8);
        }
 
        /// <summary>
        /// Serializes current CLS_ExternalTable_Info object into file
        /// </summary>
        /// <param name="fileName">full path of outupt xml file</param>
        /// <param name="encoding">Codificación</param>
        public virtual void SaveToFile(string fileName, System.Text.Encoding encoding)
        {
            System.IO.StreamWriter streamWriter = null;

            try
            {
                    // Encriptamos la información antes de guardar:
                    if (this.ServerConfig != null)
                        foreach (var i in this.ServerConfig)
                            if (i != null)
                            {
                                i.Server = CLS_Encryption.Encrypt(i.Server);
                                i.UserName = CLS_Encryption.Encrypt(i.UserName);
                                i.Password = CLS_Encryption.Encrypt(i.Password);
                                i.DataBaseName = CLS_Encryption.Encrypt(i.DataBaseName);
                                i.TableName = CLS_Encryption.Encrypt(i.TableName);
                            }

                    try
                    {
                    string xml = this.Serialize(encoding);
                    streamWriter = new System.IO.StreamWriter(fileName, false, System.Text.Encoding.UTF8);
                    streamWriter.WriteLine(xml);
                    streamWriter.Close();
                    }
                    finally
                    {
                    // Desencriptamos la informacón para continuar trabajando con la clase instanciada:
                    if (this.ServerConfig != null)
                        foreach (var i in this.ServerConfig)
                            if (i != null)
                            {
                                i.Server = CLS_Encryption.Decrypt(i.Server);
                                i.UserName = CLS_Encryption.Decrypt(i.UserName);
                                i.Password = CLS_Encryption.Decrypt(i.Password);
                                i.DataBaseName = CLS_Encryption.Decrypt(i.DataBaseName);
                                i.TableName = CLS_Encryption.Decrypt(i.TableName);
                            }
                    }
            }
            finally
                {
                    if (streamWriter != null)
                        streamWriter.Dispose();
            }
        }

		/// <summary>
		/// Deserializes xml markup from file into an CLS_ExternalTable_Info object
		/// </summary>
		/// <param name="fileName">string xml file to load and deserialize</param>
		/// <param name="obj">Output CLS_ExternalTable_Info object</param>
		/// <param name="exception">output Exception value if deserialize failed</param>
        /// <param name="encoding">Codificación</param>
        /// <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        public static bool LoadFromFile(string fileName, System.Text.Encoding encoding, out CLS_ExternalTable_Info obj, out System.Exception exception)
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
 
		public static bool LoadFromFile(string fileName, out CLS_ExternalTable_Info obj, out System.Exception exception)
		{
			return LoadFromFile(fileName, System.Text.Encoding.UTF8, out obj, out exception);
		}
 
		public static bool LoadFromFile(string fileName, out CLS_ExternalTable_Info obj)
		{
			System.Exception exception = null;
			return LoadFromFile(fileName, out obj, out exception);
		}
 
		public static CLS_ExternalTable_Info LoadFromFile(string fileName)
		{
			return LoadFromFile(fileName, System.Text.Encoding.UTF8);
		}

        /// <summary>
        /// Carga el XML desde el disco duro o bien lo crea en el disco duro
        /// desde el archivo mismo si no existiera
        /// </summary>
        /// <param name="fileName">Path del archivo con el XML a guardar</param>
        /// <returns>El XML deserializado</returns>
        public CLS_ExternalTable_Info LoadOrSaveFromFile(string fileName)
        {
            if (!System.IO.File.Exists(fileName))
                this.SaveToFile(fileName); 

            return LoadFromFile(fileName, System.Text.Encoding.UTF8);
        }

        /// <summary>
        /// Deserializes xml markup from file into an CLS_ExternalTable_Info object
        /// </summary>
        /// <param name="fileName">string xml file to load and deserialize</param>
        /// <param name="encoding">Codificación</param>
        /// <returns>The deserialized CLS_ExternalTable_Info object</returns>
        public static CLS_ExternalTable_Info LoadFromFile(string fileName, System.Text.Encoding encoding)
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

                CLS_ExternalTable_Info obj = Deserialize(xmlString);

                // Ya que la información fue cargada, se desencripta:
                if (obj != null)
                {
                    if (obj.ServerConfig != null)
                        foreach (var i in obj.serverConfigField)
                            if (i != null)
                            {
                                i.Server = CLS_Encryption.Decrypt(i.Server);
                                i.UserName = CLS_Encryption.Decrypt(i.UserName);
                                i.Password = CLS_Encryption.Decrypt(i.Password);
                                i.DataBaseName = CLS_Encryption.Decrypt(i.DataBaseName);
                                i.TableName = CLS_Encryption.Decrypt(i.TableName);
                            }
                }

                return obj;
            }
            finally
            {
                if (file != null)
                    file.Dispose();

                if (sr != null)
                    sr.Dispose();
            }
        }
    }

    /// <summary>
    /// Configuración del mapeo de campos de la tabla externa para los datos que se guardan.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Diagnostics.DebuggerStepThroughAttribute]
    public class CLS_ExternalTable_InfoBindingFields
    {
        /// <summary>
        ///  Identificador de configuración. 
        ///  1 :Pagos
        /// </summary>
        private int configIdField;

        /// <summary>
        /// Nombre del tipo de configuración.
        /// Pagos
        /// </summary>
        private string configKeyField;

        /// <summary>
        /// Campos internos del XML a asociar con los campos externos (Tabla externa).
        /// </summary>
        private List<CLS_ExternalTable_InfoBindingFieldsField> fieldField =
                new System.Collections.Generic.List<CLS_ExternalTable_InfoBindingFieldsField>();

        public CLS_ExternalTable_InfoBindingFields() { }

        ///<summary>
        ///  Identificador de configuración. 
        ///  1 :Pagos
        ///</summary>
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ConfigId
        {
            get { return configIdField; }
            set { configIdField = value; }
        }

        /// <summary>
        /// Nombre del tipo de configuración.
        /// Pagos
        /// </summary>
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ConfigKey
        {
            get { return configKeyField; }
            set { configKeyField = value; }
        }

        /// <summary>
        /// Campos internos del XML a asociar con los campos externos (Tabla externa).
        /// </summary>
        [System.Xml.Serialization.XmlElement("Field", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public List<CLS_ExternalTable_InfoBindingFieldsField> Field
        {
            get { return fieldField; }
            set { fieldField = value; }
        }
    }
}
