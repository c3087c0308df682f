/*
 * Extends the employee business layer with the SAT payroll setup. The subset "AuditaNET_SAT_NOM"
 * is backed by the report "eReport_NominaXTrabajador". Its toolbar buttons get icons that are
 * extracted from embedded resources into temporary PNG files. Each setup method follows the same
 * find-or-create pattern and leaves records that already exist untouched. The remaining public
 * methods forward to a new CLS_EmployeeSAT_DAL created on each call.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System.Data;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System.IO;
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
	public class CLS_EmployeeSAT_BAL : CLS_EmployeeBAL
	{
		public CLS_EmployeeSAT_BAL()
		{ }

		/// <summary>
		/// The optional rfc becomes the default value of the required "Codigo" filter; an empty rfc
		/// leaves that filter without a default.
		/// </summary>
		public int GetOrCreateReportNominaXTrabajador(string rfc = "")
		{
			int Id = 0;

			CLS_ReportInfo oInfo;
			CLS_ReportQuestionInfo oFilterInfo;

			CLS_ReportBAL oBAL = new CLS_ReportBAL();
			string name = "eReport_NominaXTrabajador";
			oInfo = oBAL.GetReport(name);

			// A missing report, or one with Id 0 or below, is rebuilt from scratch; an existing
			// one keeps its Id and gets its SQL and description overwritten in memory.
			if (oInfo == null || oInfo.Id <= 0)
				oInfo = new CLS_ReportInfo();

			oInfo.Name = name;
			oInfo.Description = "Reporte de nómina por trabajador para complemento recibo de nómina";
			oInfo.ReportType = CLS_ReportInfo.eReportType.Consultas;
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			// The report's SQL text comes from the DAL, so the query itself is defined in the data
			// layer, not here.
			oInfo.SQLStatement = _CLS_Employee.GetConsultaReporteNominaXTrabajador();

			List<CLS_ReportQuestionInfo> lQuestions = new List<CLS_ReportQuestionInfo>();
			oFilterInfo = new CLS_ReportQuestionInfo();
			if (!string.IsNullOrEmpty(rfc))
				oFilterInfo.DefaultValue = rfc;

			oFilterInfo.FilterName = "Codigo";
			oFilterInfo.FilterPrompt = "Empleado para exportar XML";
			oFilterInfo.FieldType = "int";
			oFilterInfo.CompareOperator = "=";
			oFilterInfo.Obligatorio = true;


			lQuestions.Add(oFilterInfo);



			// Save runs only when ActualizarPorChk is set. An existing positive Id then takes
			// precedence over Save's return value, so an unsaved new report yields 0.
			if (oInfo.ActualizarPorChk)
				Id = oBAL.Save(oInfo, lQuestions);

			if (oInfo.Id > 0)
				Id = oInfo.Id;

			return Id;
		}

		/// <summary>
		/// Adds two buttons to a subset: "Exportar XML" runs the payroll receipt through a print
		/// format, and "Cargar XMLs" launches the SAT loader executable. Each is created only when
		/// FindBy returns nothing for the same subset Id, program, section and prompt. The method
		/// always returns true.
		/// </summary>
		public bool AddButtonNominaToSubset(int subsetId)
		{
			CLS_ButtonInfo oCLS_ButtonInfo;
			string images = string.Empty;
			CLS_Button _CLS_ButtonBAL;
			List<CLS_ButtonInfo> oCLS_ButtonLst;
			int p = 0;
			// The default print format is fetched or created before the subsetId check, so this
			// call happens even when subsetId is 0 or negative and no button is added.
			int formatPrint = new CLS_ReciboSAT_BAL().GetOrCreateDefaultFormatPrint();
			if (subsetId > 0)
			{
				_CLS_ButtonBAL = new CLS_Button();
				#region CLS_ButtonInfo boton 1
				//Busqueda del objeto para editar
				oCLS_ButtonInfo = new CLS_ButtonInfo()
				{
					IdConfiguracion = subsetId,
					ProgramName = "CLSBL_Satelite_NET",
					ProgramSectionName = "CLSBL_Satelite_NET.CLSBL_Satelite_NET",
					Prompt = "Exportar XML"
				};

				oCLS_ButtonLst = _CLS_ButtonBAL.FindBy(oCLS_ButtonInfo);

				//Si no se encontró el botón, se crea ex-novo
				if (oCLS_ButtonLst == null || oCLS_ButtonLst.Count <= 0)
				{
					oCLS_ButtonInfo.IdConfiguracion = subsetId;
					oCLS_ButtonInfo.ProgramName = "CLSBL_Satelite_NET";
					oCLS_ButtonInfo.ProgramSectionName = "CLSBL_Satelite_NET.CLSBL_Satelite_NET";
					oCLS_ButtonInfo.Prompt = "Exportar XML";
					oCLS_ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionSatCore;
					oCLS_ButtonInfo.Description = "Opción Para Generar El Complemento Recibo De Nómina Del Empleado";
					oCLS_ButtonInfo.ExeFullPath = string.Empty;
					oCLS_ButtonInfo.ExeParameters = string.Empty;

					// The print-format Id is stored as text in OptionTypeId and ties button 1 to
					// the receipt format.
					oCLS_ButtonInfo.OptionTypeId = formatPrint.ToString();
					oCLS_ButtonInfo.Order = 1;
					oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.MinetraParametersElement;
					oCLS_ButtonInfo.MinetraParameters = "|Reporte|eBook_SAT_Recibo_Nomina";
					// Button 1 is saved only when its icon file was actually written. If
					// extraction yields no file, the button is silently skipped, and the next call
					// will try to create it again.
					images = createTempFile("CFDI_Runtime.Reports_icon.png");
					if (!string.IsNullOrEmpty(images) && File.Exists(images))
					{
						oCLS_ButtonInfo.IconPath = images;
						p = _CLS_ButtonBAL.Save(oCLS_ButtonInfo);
						// Upload needs the Id returned by Save, so the save must come first; the
						// current user's initials are recorded with the icon.
						_CLS_ButtonBAL.UploadIconImageFile(p, images, gUsuario.Iniciales);
					}
				}
				#endregion

				#region CLS_ButtonInfo boton 2
				//Busqueda del objeto para editar
				oCLS_ButtonInfo = new CLS_ButtonInfo()
				{
					IdConfiguracion = subsetId,
					ProgramName = "CLSBL_Satelite_NET",
					ProgramSectionName = "CLSBL_Satelite_NET.CLSBL_Satelite_NET",
					Prompt = "Cargar XMLs"
				};

				oCLS_ButtonLst = _CLS_ButtonBAL.FindBy(oCLS_ButtonInfo);

				//Si no se encontró el botón, se crea ex-novo
				if (oCLS_ButtonLst == null || oCLS_ButtonLst.Count <= 0)
				{
					// Button 2 keeps the search keys from its initializer and only adds the
					// process details. It launches the external executable with fixed option
					// switches instead of a Minetra parameter string.
					oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.OptionsProcessElement;
					oCLS_ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionAud;
					oCLS_ButtonInfo.Description = "Opción Para Cargar Los Comprobantes Fiscales Del Empleado";
					oCLS_ButtonInfo.ExeFullPath = @"RevisionSAT.exe&estuderOptionExecutor|X|";
					oCLS_ButtonInfo.ExeParameters = "/option2=0 /option3=23 /option4=xxx /option5=5 /option6=0 /option7=0 /option8=1 /option9=xxx";
					oCLS_ButtonInfo.Order = 2;
					images = createTempFile("CFDI_Runtime.XML_Data_2.png");
					if (!string.IsNullOrEmpty(images) && File.Exists(images))
					{
						oCLS_ButtonInfo.IconPath = images;
						p = _CLS_ButtonBAL.Save(oCLS_ButtonInfo);
						_CLS_ButtonBAL.UploadIconImageFile(p, images, gUsuario.Iniciales);
					}
				}
				#endregion
			}

			return true;
		}

		/// <summary>
		/// Adds a single "Descargar XML" button to the Catalogos.Empleados section of an
		/// integrator. It uses the same find-or-create rule as the subset buttons, does nothing
		/// when IntegradorId is 0 or below, and always returns true.
		/// </summary>
		public bool AddButtonEmployeeToIntegrador(int IntegradorId)
		{
			string images = string.Empty;
			int p = 0;

			if (IntegradorId > 0)
			{
				CLS_Button _CLS_ButtonBAL = new CLS_Button();

				#region CLS_ButtonInfo boton 1
				//Busqueda del objeto para editar
				CLS_ButtonInfo oCLS_ButtonInfo = new CLS_ButtonInfo()
				{
					IdConfiguracion = IntegradorId,
					ProgramName = "Catalogos",
					ProgramSectionName = "Catalogos.Empleados",
					Prompt = "Descargar XML"
				};

				List<CLS_ButtonInfo> oCLS_ButtonLst = _CLS_ButtonBAL.FindBy(oCLS_ButtonInfo);

				//Si no se encontró el botón, se crea ex-novo
				if (oCLS_ButtonLst == null || oCLS_ButtonLst.Count <= 0)
				{
					oCLS_ButtonInfo.IdConfiguracion = IntegradorId;
					oCLS_ButtonInfo.ProgramName = "Catalogos";
					oCLS_ButtonInfo.ProgramSectionName = "Catalogos.Empleados";
					oCLS_ButtonInfo.Prompt = "Descargar XML";
					oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.OptionsProcessElement;
					oCLS_ButtonInfo.Description = "Opción Para Generar El Complemento Recibo De Nómina Del Empleado";
					oCLS_ButtonInfo.ExeFullPath = @"RevisionSAT.exe&estuderOptionExecutor|X|";
					oCLS_ButtonInfo.ExeParameters = string.Empty;

					oCLS_ButtonInfo.Order = 1;
					images = createTempFile("CFDI_Runtime.Reports_icon.png");
					// As with the subset buttons, the button is saved and its icon uploaded only
					// if the temporary icon file exists.
					if (!string.IsNullOrEmpty(images) && File.Exists(images))
					{
						oCLS_ButtonInfo.IconPath = images;
						p = _CLS_ButtonBAL.Save(oCLS_ButtonInfo);
						_CLS_ButtonBAL.UploadIconImageFile(p, images, gUsuario.Iniciales);
					}
				}


				#endregion
			}

			return true;
		}

		/// <summary>
		/// Writes an embedded image to "IntegradorBookImages" under the current directory and
		/// returns the file path. The file name is the resource name followed by a
		/// ddMMyyyyHHmmssfff timestamp and ".png", so calls made in different milliseconds never
		/// overwrite each other.
		/// </summary>
		private string createTempFile(string resourceName)
		{
			string path;
			string file;
			string rName;
			string resultado;
			try
			{
				path = Path.Combine(Environment.CurrentDirectory, @"IntegradorBookImages\");
				rName = string.Format(@"{0}_{1}.png", resourceName, DateTime.Now.ToString("ddMMyyyyHHmmssfff"));
				file = Path.Combine(path, rName);

				// The folder is created on first use, so callers need not prepare it.
				if (!Directory.Exists(path))
					Directory.CreateDirectory(path);

				// Only the two known resource names write an image. Any other name still returns a
				// path, but nothing is written there, so the callers' File.Exists check fails and
				// no button is saved.
				switch (resourceName)
				{
					case "CFDI_Runtime.Reports_icon.png":
						Resources.Reports_icon.Save(file);
						break;
					case "CFDI_Runtime.XML_Data_2.png":
						Resources.XML_Data_2.Save(file);
						break;
				}

				resultado = file;
			}
			catch (System.Exception ex)
			{
				throw ex;
			}
			return resultado;
		}

		/// <summary>
		/// Returns the "AuditaNET_SAT_NOM" subset, creating it only when the lookup gives null. An
		/// existing subset is returned as found, with none of the settings below applied.
		/// </summary>
		public CLS_SubsetInfo GetOrCreateDefaultSubsetNominaXTrabajador()
		{
			CLS_SubSet _CLS_Subset = new CLS_SubSet();
			CLS_SubsetInfo oCLS_SubsetInfo = _CLS_Subset.GetSubSetConfiguration("AuditaNET_SAT_NOM");

			if (oCLS_SubsetInfo == null)
			{
				oCLS_SubsetInfo = new CLS_SubsetInfo();
				oCLS_SubsetInfo.AllowDelete = false;
				oCLS_SubsetInfo.AllowEdit = false;
				oCLS_SubsetInfo.AllowNew = false;
				oCLS_SubsetInfo.Code = "AuditaNET_SAT_NOM";
				oCLS_SubsetInfo.Title = "Nómina por trabajador";
				oCLS_SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
				// Creating the subset also ensures its source report exists. Because no rfc is
				// passed, the Codigo filter gets no default. If the report is not saved, SourceId
				// is 0.
				oCLS_SubsetInfo.SourceId = GetOrCreateReportNominaXTrabajador();
				oCLS_SubsetInfo.DisplayEmailButton = false;
				oCLS_SubsetInfo.DisplayExcelButton = true;
				oCLS_SubsetInfo.DisplayPreviewButton = false;
				// The Id from Save is written back, so the returned object can be passed straight
				// to the button methods.
				oCLS_SubsetInfo.Id = (_CLS_Subset.Save(oCLS_SubsetInfo));
			}

			return oCLS_SubsetInfo;
		}

		/// <summary>
		/// Same as button 1 of AddButtonNominaToSubset, except that MinetraParameters is
		/// "empleados". The search uses the same subset Id, program, section and prompt, so
		/// whichever of the two methods runs first decides which parameters the "Exportar XML"
		/// button keeps. It always returns true.
		/// </summary>
		public bool addButontoSubset(int subsetId)
		{
			CLS_ButtonInfo oCLS_ButtonInfo;
			string images = string.Empty;
			CLS_Button _CLS_ButtonBAL;
			List<CLS_ButtonInfo> oCLS_ButtonLst;
			int p = 0;
			// As in AddButtonNominaToSubset, the print format is resolved even when subsetId is
			// not positive.
			int formatPrint = new CLS_ReciboSAT_BAL().GetOrCreateDefaultFormatPrint();
			if (subsetId > 0)
			{
				_CLS_ButtonBAL = new CLS_Button();
				#region CLS_ButtonInfo boton 1
				//Busqueda del objeto para editar
				oCLS_ButtonInfo = new CLS_ButtonInfo()
				{
					IdConfiguracion = subsetId,
					ProgramName = "CLSBL_Satelite_NET",
					ProgramSectionName = "CLSBL_Satelite_NET.CLSBL_Satelite_NET",
					Prompt = "Exportar XML"
				};

				oCLS_ButtonLst = _CLS_ButtonBAL.FindBy(oCLS_ButtonInfo);

				//Si no se encontró el botón, se crea ex-novo
				if (oCLS_ButtonLst == null || oCLS_ButtonLst.Count <= 0)
				{
					oCLS_ButtonInfo.IdConfiguracion = subsetId;
					oCLS_ButtonInfo.ProgramName = "CLSBL_Satelite_NET";
					oCLS_ButtonInfo.ProgramSectionName = "CLSBL_Satelite_NET.CLSBL_Satelite_NET";
					oCLS_ButtonInfo.Prompt = "Exportar XML";
					oCLS_ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OptionSatCore;
					oCLS_ButtonInfo.Description = "Opción Para Generar El Complemento Recibo De Nómina Del Empleado";
					oCLS_ButtonInfo.ExeFullPath = string.Empty;
					oCLS_ButtonInfo.ExeParameters = string.Empty;

					oCLS_ButtonInfo.OptionTypeId = formatPrint.ToString();
					oCLS_ButtonInfo.Order = 1;
					oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.MinetraParametersElement;
					oCLS_ButtonInfo.MinetraParameters = "empleados";
					images = createTempFile("CFDI_Runtime.Reports_icon.png");
					if (!string.IsNullOrEmpty(images) && File.Exists(images))
					{
						oCLS_ButtonInfo.IconPath = images;
						p = _CLS_ButtonBAL.Save(oCLS_ButtonInfo);
						_CLS_ButtonBAL.UploadIconImageFile(p, images, gUsuario.Iniciales);
					}
				}
				#endregion

			}

			return true;
		}

		/// <summary>
		/// The methods from here to the end each create a new DAL and forward to it, so nothing is
		/// cached between calls.
		/// </summary>
		public DataTable GetEmployees()
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetEmployees();
		}

		public DataTable GetEmployeesAll()
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetEmployeesAll();
		}
		public DataTable GetCountEmployees()
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetCountEmployees();
		}

		public DataTable GetCatalogos()
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetCatalogos();
		}

		public DataTable GetTopEmployeesAll(int Registros)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetTopEmployeesAll(Registros);
		}

		/// <summary>
		/// This method and the three import methods below always return 0; the DAL's own result, if
		/// any, is not passed back.
		/// </summary>
		public int MarcaEmployeeEspirit(string CveTrabajador)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			_CLS_Employee.MarcaEmployeeEspirit(CveTrabajador);
			return 0;
		}

		public int ImportaClaveEmpresa(DataRow row)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			_CLS_Employee.ImportaClaveEmpresa(row);
			return 0;
		}

		public int ImportaClaveSucursal(DataRow row)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			_CLS_Employee.ImportaClaveSucursal(row);
			return 0;
		}

		public int ImportaClaveDeptoPuesto(DataRow row)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			_CLS_Employee.ImportaClaveDeptoPuesto(row);
			return 0;
		}

		/// <summary>
		/// The three flags choose which books the DAL draws RFCs from: clients, suppliers and
		/// employees.
		/// </summary>
		public DataTable GetRFCsFromBooks(bool GetClients, bool GetSuppliers, bool GetEmployees)
		{
			CLS_EmployeeSAT_DAL _CLS_Employee = new CLS_EmployeeSAT_DAL();
			return _CLS_Employee.GetRFCsFromBooks(GetClients, GetSuppliers, GetEmployees);
		}

	}
}
