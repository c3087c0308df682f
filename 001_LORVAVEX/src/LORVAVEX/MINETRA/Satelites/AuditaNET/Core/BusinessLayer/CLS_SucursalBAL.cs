using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_SucursalBAL
    {
        #region Miembros
        private BranchRepository m_DataAccessLayer;
        private BranchRepository m_Company;
        private String m_BookName;
        /// <summary>
        /// Version de la Plantilla, esto es, que si cambia el Template, la version puede cambiar, se usara así hasta que se presente otro caso
        /// </summary>
        public const string TemplateVersion = "4.4.5.1";
        private string m_ConnectionString;
        #endregion
        #region Constructores
        public CLS_SucursalBAL()
        {
            m_DataAccessLayer = new BranchRepository();
            m_BookName = StringLookup.Get(996416848);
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
        public List<CLS_SucursalInfo> GetSucursales()
        {
            BranchRepository _DataAccessLayer = new BranchRepository();
            return _DataAccessLayer.LoadBranches();
        }

        public CLS_BookStructure GetSucursalesBookStructure(String _AssemblyName)
        {
            try
            {
                CLS_Template_Fields LINE;
                CLS_Template_Field_Collection lINEA;
                CLS_BookInfo i;

                CLS_Template plantilla;
                #region Crear definición de libro
                string aliasName =  StringLookup.Get(996416891);
                i = new CLS_BookInfo();                                    //Contiene la definición del libro
                i.ActualFolio = 1;                                                   //Actual Folio
                i.InitialFolio = 1;                                                  //Inicial Folio
                i.LastUser = gUsuario.Login;                                                //Usuario de la última modificación
                i.Name = BookName;                                                   //Nombre del Libro
                i.Description =  StringLookup.Get(996436228);                           //Descripción del libro
                i.HeaderTableName = BookName;                                        //Nombre de la tabla del libro, generalmente es el mismo del libro
                i.Status = CLS_BookInfo.eStatus.RICH_TEXT_ENABLED;                          //Habilita el Rich Text para el libro
                #endregion
                #region Crear plantilla de libro
                lINEA = new CLS_Template_Field_Collection();
                CLS_CompaniaBAL m_oCompanyBAL = new CLS_CompaniaBAL();
                LINE = new CLS_Template_Fields();
                #region crear campos de la plantilla

                LINE = new CLS_Template_Fields();
                LINE.Coord_X = 0;
                LINE.Coord_Y = 20;
                LINE.Description =  StringLookup.Get(996434692);
                LINE.Documentation =  StringLookup.Get(996416775);
                LINE.FieldName =  StringLookup.Get(996434692);
                LINE.FieldType =  StringLookup.Get(996438385);
                LINE.isMandatory = true;
                LINE.Length = 20;
                LINE.Letter = string.Empty;
                LINE.Read_Only = false;
                LINE.SectionType = 'E';                                                      //S=Section; E=Enclosure; D=Details
                LINE.TabIndex = 5;
                LINE.Width = 112;
                LINE.HelpId = m_oCompanyBAL.GetHelpCompany();
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.BaseField = 1;
                LINE.Coord_X = 0;
                LINE.Coord_Y = 40;
                LINE.Description =  StringLookup.Get(996419262);                    //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996416814);         //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.FieldName =  StringLookup.Get(996419262);
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)               
                LINE.isMandatory = true;                                                     //Obligatoriedad (True or False)
                LINE.Length = 100;                                                            //Longitud del Campo
                LINE.Letter = string.Empty;                                         //Alias en inglés
                LINE.TabIndex = 10;                                       //Que tan al fondo está en el doctree (1-100)
                LINE.Width = 150;                                                            //Largo del campo                                                                        
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);     
                                                         
                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 60;
                LINE.Description =  StringLookup.Get(996417234);                      //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417234);        //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;                                                     //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996417234);                  //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                              
                LINE.Length = 80;                                                            //Longitud del Campo               
                LINE.TabIndex = 20;                                      //Que tan al fondo está en el doctree (1-100)
                LINE.Letter = string.Empty;           
                LINE.Width = 400;                                                            //Largo del campo           
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);  

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 80;
                LINE.Description =  StringLookup.Get(996417222);                            //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417267);           //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996417181);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.Length = 30;                                                            //Longitud del Campo                
                LINE.TabIndex = 25;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;                  
                LINE.Width = 112;                                                            //Largo del campo      
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 100;
                LINE.Description =  StringLookup.Get(996417164);         //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417209);     //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = false;   //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996417079);               //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                          
                LINE.Length = 30;                                                            //Longitud del Campo                
                LINE.TabIndex = 30;                                       //Que tan al fondo está en el doctree (1-100)          
                LINE.Letter = string.Empty;          
                LINE.Width = 112;                                                            //Largo del campo      
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);    

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 120;
                LINE.Description =  StringLookup.Get(996417062);                 //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417493);     //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = false;  //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996417062);           //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                              
                LINE.Length = 60;                                                            //Longitud del Campo                 
                LINE.TabIndex = 35;                                      //Que tan al fondo está en el doctree (1-100)      
                LINE.Letter = string.Empty;            
                LINE.Width = 400;                                                            //Largo del campo   
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 140;
                LINE.Description =  StringLookup.Get(996417385);                   //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417385);       //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996417385);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                     //Tipo de campo (Texto, Entero, Flota ...)                            
                LINE.Length = 80;                                                            //Longitud del Campo                 
                LINE.TabIndex = 40;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;            
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 200;                                                            //Largo del campo   
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 160;
                LINE.Description =  StringLookup.Get(996417307);             //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996417291);         //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = false;  //Obligatoriedad (True or False) 
                LINE.FieldName =  StringLookup.Get(996417307);         //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                      //Tipo de campo (Texto, Entero, Flota ...)                              
                LINE.Length = 60;                                                            //Longitud del Campo                 
                LINE.TabIndex = 45;                                      //Que tan al fondo está en el doctree (1-100)    
                LINE.Letter = string.Empty;            
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 200;                                                            //Largo del campo   
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 180;
                LINE.Description =  StringLookup.Get(996415711);      //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415711);       //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)
                LINE.FieldName =  StringLookup.Get(996415711);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                      //Tipo de campo (Texto, Entero, Flota ...)                                
                LINE.Length = 60;                                                            //Longitud del Campo                 
                LINE.TabIndex = 50;                                      //Que tan al fondo está en el doctree (1-100)      
                LINE.Letter = string.Empty;           
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 200;                                                            //Largo del campo   
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 200;
                LINE.Description =  StringLookup.Get(996415695);      //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415695);      //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996415695);   //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                      //Tipo de campo (Texto, Entero, Flota ...)                                      
                LINE.Length = 60;                                                            //Longitud del Campo               
                LINE.TabIndex = 55;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;         
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 200;                                                            //Largo del campo   
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 220;
                LINE.Description =  StringLookup.Get(996415682);                  //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415682);     //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true; //Obligatoriedad (True or False)               
                LINE.FieldName =  StringLookup.Get(996415682);         //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                      //Tipo de campo (Texto, Entero, Flota ...)                                      
                LINE.Length = 60;                                                            //Longitud del Campo             
                LINE.TabIndex = 60;                                      //Que tan al fondo está en el doctree (1-100)       
                LINE.Letter = string.Empty;          
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 200;                                                            //Largo del campo   
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 240;
                LINE.Description =  StringLookup.Get(996415735);               //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415735);            //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = true;  //Obligatoriedad (True or False)                            
                LINE.FieldName =  StringLookup.Get(996415715);               //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                            //Tipo de campo (Texto, Entero, Flota ...)                            
                LINE.Length = 10;                                                            //Longitud del Campo               
                LINE.TabIndex = 65;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;             
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 112;                                                            //Largo del campo  
                lINEA.Add(LINE);       

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 260;
                LINE.Description =  StringLookup.Get(996415632);   //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415632);    //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = false;  //Obligatoriedad (True or False)                            
                LINE.FieldName =  StringLookup.Get(996415632);     //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                     //Tipo de campo (Texto, Entero, Flota ...)                                    
                LINE.Length = 20;                                                            //Longitud del Campo               
                LINE.TabIndex = 70;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;            
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 112;                                                            //Largo del campo  
                lINEA.Add(LINE);

                LINE = new CLS_Template_Fields();                                           //Nueva Linea
                LINE.Coord_X = 0;
                LINE.Coord_Y = 280;
                LINE.Description =  StringLookup.Get(996415617);    //Titulo (Muestra en las plantillas de los libros) 
                LINE.Documentation =  StringLookup.Get(996415617);   //Pista (Descripcion de los campos que debe llenar el usuario 
                LINE.isMandatory = false;  //Obligatoriedad (True or False)                            
                LINE.FieldName =  StringLookup.Get(996415655);             //Name con el que se guarda en la solucion
                LINE.FieldType =  StringLookup.Get(996438385);                     //Tipo de campo (Texto, Entero, Flota ...)                                          
                LINE.Length = 1000;                                                          //Longitud del Campo            
                LINE.TabIndex = 75;                                      //Que tan al fondo está en el doctree (1-100)     
                LINE.Letter = string.Empty;           
                LINE.Read_Only = false;
                LINE.SectionType = 'E';
                LINE.Width = 350;                                                            //Largo del campo 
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
                String errorMsg =  StringLookup.Get(996415569) + ex.Message;
                Console.WriteLine(errorMsg);
                throw new Exception(errorMsg);
            }
        }

        #endregion
        #region Métodos Privados      
        #endregion
    }
}
