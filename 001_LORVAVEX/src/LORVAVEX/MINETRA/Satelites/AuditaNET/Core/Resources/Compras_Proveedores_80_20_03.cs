/*
 * Gives typed access to the embedded layout Compras_Proveedores_80_20_03.rpt through ReportClass,
 * naming the resource and mapping eight sections and two parameter fields to fixed indexes. The
 * section layout matches the _02 report index for index, including the second group header placed
 * before the first. Nothing is cached or set here; each getter goes back to ReportDefinition or
 * DataDefinition. The indexes are therefore right only while the .rpt keeps this order.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Reports
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;

    /// <summary>
    /// Summary description for Compras_Proveedores_80_20_03.
    /// </summary>
    public class Compras_Proveedores_80_20_03 : ReportClass
    {
        /// <summary>
        /// Does no work of its own; loading the layout is left to ReportClass, using the resource
        /// names below.
        /// </summary>
        public Compras_Proveedores_80_20_03()
        {
        }
        public override string ResourceName
        {
            get { return "Compras_Proveedores_80_20_03.rpt"; }
            set { }
        }

        public override bool NewGenerator
        {
            get { return true; }
            set { }
        }
        
        /// <summary>
        /// A literal path that must match the embedded resource name character for character,
        /// including the _03 suffix.
        /// </summary>
        public override string FullResourceName
        {
            get { return "LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Resources.Compras_Proveedores_80_20_03.rpt"; }
            set { }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section ReportHeaderSection1
        {
            get { return ReportDefinition.Sections[0]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Section PageHeaderSection1
        {
            get { return ReportDefinition.Sections[1]; }
        }
        
        /// <summary>
        /// Carries suffix 2 but is stored at index 2, before GroupHeaderSection1 at 3; reordering
        /// the groups in the .rpt means swapping these indexes.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section GroupHeaderSection2
        {
            get { return ReportDefinition.Sections[2]; }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section GroupHeaderSection1
        {
            get { return ReportDefinition.Sections[3]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Section DetailSection1
        {
            get { return ReportDefinition.Sections[4]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section GroupFooterSection1
        {
            get { return ReportDefinition.Sections[5]; }
        }

        /// <summary>
        /// The footer indexes run 5, 6 and 7: group footer, then report footer, then page footer
        /// last.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section ReportFooterSection1
        {
            get { return ReportDefinition.Sections[6]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section PageFooterSection1
        {
            get { return ReportDefinition.Sections[7]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_FechaInicial
        {
            get { return DataDefinition.ParameterFields[0]; }
        }

        /// <summary>
        /// Index 1, right after the parameter at 0; a parameter added to the .rpt ahead of these
        /// would shift both.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_FechaFinal
        {
            get { return DataDefinition.ParameterFields[1]; }
        }
    }
}
