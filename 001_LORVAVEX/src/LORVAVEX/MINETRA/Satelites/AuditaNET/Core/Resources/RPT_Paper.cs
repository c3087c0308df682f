/*
 * Presents the embedded Crystal Reports layout RPT_Paper.rpt as a typed ReportClass, with five
 * ungrouped sections at indexes 0 to 4 and seven parameter fields at indexes 0 to 6. The parameter
 * getters are tied to position, not name, so inserting or reordering a parameter in the .rpt
 * changes what every later getter returns. For example, a new parameter stored first would make
 * Parameter_Tipo, at index 6, return the field now at index 5, Parameter_NumRegistroBusqueda.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Reports
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;

    /// <summary>
    /// Summary description for RPT_Paper.
    /// </summary>
    public class RPT_Paper : ReportClass
    {
        /// <summary>
        /// Adds nothing beyond the base ReportClass constructor.
        /// </summary>
        public RPT_Paper()
        {
        }
        public override string ResourceName
        {
            get { return "RPT_Paper.rpt"; }
            set { }
        }

        public override bool NewGenerator
        {
            get { return true; }
            set { }
        }
        
        public override string FullResourceName
        {
            get { return "LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Resources.RPT_Paper.rpt"; }
            set { }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section ReportHeaderSection1
        {
            get { return ReportDefinition.Sections[0]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section PageHeaderSection1
        {
            get { return ReportDefinition.Sections[1]; }
        }

        /// <summary>
        /// With no group sections, the detail section is index 2, the same slot as in the
        /// Compras_Totales reports.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section DetailSection1
        {
            get { return ReportDefinition.Sections[2]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section ReportFooterSection1
        {
            get { return ReportDefinition.Sections[3]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Section PageFooterSection1
        {
            get { return ReportDefinition.Sections[4]; }
        }

        /// <summary>
        /// The first two parameters take indexes 0 and 1; the getters return field objects only,
        /// and setting their values is left to the code that runs the report.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_FHAINI
        {
            get { return DataDefinition.ParameterFields[0]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_FHAFIN
        {
            get { return DataDefinition.ParameterFields[1]; }
        }

        /// <summary>
        /// Index 2; the four getters after it continue at 3 through 6 in the same stored order.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_CampoFecha
        {
            get { return DataDefinition.ParameterFields[2]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_RFCBusqueda
        {
            get { return DataDefinition.ParameterFields[3]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public IParameterField Parameter_UUIDBusqueda
        {
            get { return DataDefinition.ParameterFields[4]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_NumRegistroBusqueda
        {
            get { return DataDefinition.ParameterFields[5]; }
        }

        /// <summary>
        /// The last parameter, at index 6, which is the highest index the class uses, so the .rpt
        /// must define at least seven parameters for this getter to return a field.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_Tipo
        {
            get { return DataDefinition.ParameterFields[6]; }
        }
    }
}
