/*
 * Binds the embedded layout Compras_Totales_01.rpt to a typed ReportClass that returns its five
 * ungrouped sections and one parameter by index. Its section and parameter positions are the same
 * as in Compras_Totales02, but each class reads its own resource. A layout change in one .rpt
 * therefore needs only that class's indexes checked.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Reports
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;

    /// <summary>
    /// Summary description for Compras_Totales_01.
    /// </summary>
    public class Compras_Totales_01 : ReportClass
    {
        public Compras_Totales_01()
        {
        }
        public override string ResourceName
        {
            get { return "Compras_Totales_01.rpt"; }
            set { }
        }

        /// <summary>
        /// Constant true; the empty setter drops any assignment.
        /// </summary>
        public override bool NewGenerator
        {
            get { return true; }
            set { }
        }
        
        public override string FullResourceName
        {
            get { return "LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Resources.Compras_Totales_01.rpt"; }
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
        
        /// <summary>
        /// Index 3 is the report footer and index 4 the page footer, which comes last in the stored
        /// list.
        /// </summary>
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
        /// Index 0 is the only parameter this class reads, so the .rpt needs at least one parameter
        /// field for this getter to succeed.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_ANIO
        {
            get { return DataDefinition.ParameterFields[0]; }
        }
    }
}
