/*
 * Maps the embedded layout Compras_Totales02.rpt onto a typed ReportClass with five sections and a
 * single parameter field. Because it has no group sections, the detail section sits at index 2 and
 * the footers at 3 and 4. These indexes differ from the grouped Compras_Proveedores reports, so
 * they cannot be copied from them.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Reports
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;

    /// <summary>
    /// Summary description for Compras_Totales02.
    /// </summary>
    public class Compras_Totales02 : ReportClass
    {
        public Compras_Totales02()
        {
        }
        public override string ResourceName
        {
            get { return "Compras_Totales02.rpt"; }
            set { }
        }

        public override bool NewGenerator
        {
            get { return true; }
            set { }
        }
        
        /// <summary>
        /// The literal path of the embedded .rpt. This name has no underscore before 02, unlike
        /// Compras_Totales_01, so the string must be copied exactly.
        /// </summary>
        public override string FullResourceName
        {
            get { return "LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Resources.Compras_Totales02.rpt"; }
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
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section DetailSection1
        {
            get { return ReportDefinition.Sections[2]; }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Section ReportFooterSection1
        {
            get { return ReportDefinition.Sections[3]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section PageFooterSection1
        {
            get { return ReportDefinition.Sections[4]; }
        }

        /// <summary>
        /// The only parameter field, at index 0; the getter returns the field object and leaves
        /// assigning its value to callers.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public IParameterField Parameter_ANIO
        {
            get { return DataDefinition.ParameterFields[0]; }
        }
    }
}
