using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_SerieBAL
    {
        #region Miembros
        private SeriesRepository m_DataAccessLayer;
        private String m_BookName;
        /// <summary>
        /// Version de la Plantilla, esto es, que si cambia el Template, la version puede cambiar, se usara así hasta que se presente otro caso
        /// </summary>
        public const string TemplateVersion = "4.4.5.1";
        private string m_ConnectionString;
        #endregion
        #region Constructores
        public CLS_SerieBAL()
        {
            m_DataAccessLayer = new SeriesRepository();
            m_BookName = StringLookup.Get(996413482);
        }
        #endregion
        #region Miembros públicos
        public string BookName
        {
            get { return m_BookName; }
            set { m_BookName = value; }
        }
        public string ConnectionString
        {
            get { return m_ConnectionString; }
            set { m_ConnectionString = value; }
        }
        public List<CLS_SerieInfo> GetSeries()
        {
            return m_DataAccessLayer.GetSeries();
        }

        public CLS_BookStructure GetSeriesBookStructure(String _AssemblyName)
        {
            try
            {
                CLS_Template_Fields LINE;
                CLS_Template_Field_Collection lINEA;
                CLS_BookInfo i;

                CLS_Template plantilla;
                #region Crear definición de libro
                string aliasName =  StringLookup.Get(996413913);
                i = new CLS_BookInfo();                                    //Contiene la definición del libro
                i.ActualFolio = 1;                                                   //Actual Folio
                i.InitialFolio = 1;                                                  //Inicial Folio
                i.LastUser = gUsuario.Login;                                                //Usuario de la última modificación
                i.Name = BookName;                                                   //Nombre del Libro
                i.Description = StringLookup.Get(996413849);                            //Descripción del libro
                i.HeaderTableName = BookName;                                        //Nombre de la tabla del libro, generalmente es el mismo del libro
                i.Status = CLS_BookInfo.eStatus.RICH_TEXT_ENABLED;                          //Habilita el Rich Text para el libro
                i.IsForModule = true;
                #endregion
                #region Crear plantilla de libro
                lINEA = new CLS_Template_Field_Collection();
                LINE = new CLS_Template_Fields();
                #region crear campos de la plantilla

                LINE = new CLS_Template_Fields();
                LINE.Coord_X = 5;
                LINE.Coord_Y = 5;
                LINE.Description =  StringLookup.Get(996434692);
                LINE.Documentation =  StringLookup.Get(996413829);                 
                LINE.FieldName =  StringLookup.Get(996434692);
                LINE.FieldType =  StringLookup.Get(996438385);
                LINE.isMandatory = true;
                LINE.Length = 20;
                LINE.Letter = string.Empty;
                LINE.Read_Only = false;
                LINE.SectionType = 'E';                                                      //S=Section; E=Enclosure; D=Details
                LINE.TabIndex = 0;
                LINE.Width = 112;
                lINEA.Add(LINE);


                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 25;
                LINE.Description =  StringLookup.Get(996413861);                         //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996413775);           //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.FieldName =  StringLookup.Get(996413803);                            //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                            //Tipo de campo (Texto, Entero, Flota ...)               
                LINE.isMandatory = true;                                                     //Obligatoriedad (True or False)
                LINE.Length = 20;                                                            //Longitud del Campo
                LINE.Letter = StringLookup.Get(996426278);                                         //Alias en inglés             
                LINE.TabIndex = 5;                                       //Que tan al fondo está en el doctree (1-100)
                LINE.Width = 112;                                                            //Largo del campo            
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 45;
                LINE.Description =  StringLookup.Get(996439853);                      //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996439853);        //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;                                                     //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996413719);                  //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                              
                LINE.Length = 10;                                                            //Longitud del Campo               
                LINE.TabIndex = 10;                                      //Que tan al fondo está en el doctree (1-100)
                LINE.Letter = string.Empty;           
                LINE.Width = 112;                                                            //Largo del campo           
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);  

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 65;
                LINE.Description =  StringLookup.Get(996413706);                            //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996413753);           //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996414169);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                         //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.TabIndex = 15;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996428955);    //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo      
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 85;
                LINE.Description =  StringLookup.Get(996414153);         //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996414204);          //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996414103);              //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438373);                     //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.TabIndex = 20;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996436889);             //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo      
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 105;
                LINE.Description =  StringLookup.Get(996427532);             //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996414090);         //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;   //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996427532);           //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                            //Tipo de campo (Texto, Entero, Flota ...)                        
                LINE.TabIndex = 25;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = StringLookup.Get(996436881);        //Alias en inglés                  
                LINE.Width = 112;                                                            //Largo del campo  
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 125;
                LINE.Description =  StringLookup.Get(996414039);           //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996414077);      //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;   //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996413966);             //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438373);                            //Tipo de campo (Texto, Entero, Flota ...) 
                LINE.TabIndex = 29;                                      //Que tan al fondo está en el doctree (1-100)  
                LINE.Width = 112;
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 145;
                LINE.Description =  StringLookup.Get(996414012);            //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996413990);       //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996414462);       //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                           
                LINE.Length = 10;                                                            //Longitud del Campo               
                LINE.TabIndex = 30;                                      //Que tan al fondo está en el doctree (1-100)
                LINE.Letter = string.Empty;           
                LINE.Width = 112;                                                            //Largo del campo
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 165;
                LINE.Description =  StringLookup.Get(996414442);       //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996414356);   //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996414292);  //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438373);                     //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.Length = 10;                                                            //Longitud del Campo                
                LINE.TabIndex = 31;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;            
                LINE.DefaultValue = Convert.ToString(0);
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 20;
                LINE.Coord_Y = 85;
                LINE.Description =  StringLookup.Get(996414272);                     //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996414312);          //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996414217);              //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                      //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.TabIndex = 31;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996427667);           //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo             
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 85;
                LINE.Description =  StringLookup.Get(996414260);           //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996416735);         //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996416763);       //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                     //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.TabIndex = 32;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996425093);           //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo   
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 105;
                LINE.Description =  StringLookup.Get(996416744);              //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996416660);          //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996416683);               //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                     //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.TabIndex = 35;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996425101);                  //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo    
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 145;
                LINE.Description =  StringLookup.Get(996416602);           //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996416584);       //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996416543);         //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996426920);                     //Tipo de campo (Texto, Entero, Flota ...)                            
                LINE.TabIndex = 40;                                      //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = StringLookup.Get(996425109);         //Alias en inglés                       
                LINE.Width = 112;                                                            //Largo del campo   
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 165;
                LINE.Description =  StringLookup.Get(996416527);      //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996416574);       //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996416984);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                     //Tipo de campo (Texto, Entero, Flota ...)                                          
                LINE.Length = 500;                                                           //Longitud del Campo                 
                LINE.TabIndex = 45;                                      //Que tan al fondo está en el doctree (1-100)    
                LINE.Letter = string.Empty;            
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                LINE.Width = 400;                                                            //Largo del campo   
                lINEA.Add(LINE);


                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 5;
                LINE.Coord_Y = 185;
                LINE.Description =  StringLookup.Get(996416968);         //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417011);     //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996416909);       //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                     //Tipo de campo (Texto, Entero, Flota ...)                                        
                LINE.Length = 1000;                                                          //Longitud del Campo                    
                LINE.TabIndex = 50;                                      //Que tan al fondo está en el doctree (1-100)   
                LINE.Letter = string.Empty;                  
                LINE.Read_Only = false;
                LINE.SectionType = 'D';
                LINE.Width = 400;                                                            //Largo del campo   
                lINEA.Add(LINE);

                #endregion
                #region Asignar template a propiedad del meta libro
                plantilla = new CLS_Template();                                    //Plantilla
                plantilla.Description = i.Name;
                plantilla.Fields = lINEA;
                plantilla.Version =  StringLookup.Get(996416957);              //Header Table Format Version
                #endregion
                #endregion
                return new CLS_BookStructure(_AssemblyName, i, aliasName, plantilla);
            }
            catch (Exception ex)
            {
                String errorMsg =  StringLookup.Get(996416943) + ex.Message;
                Console.WriteLine(errorMsg);
                throw new Exception(errorMsg);
            }
        }

        #endregion
        #region Métodos Privados      
        #endregion
    }
}
