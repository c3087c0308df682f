// Stand-in for SAP Crystal Reports (CrystalDecisions.CrystalReports.Engine / CrystalDecisions.Shared; not served):
// a plain stand-in with only the members 001's report wrappers (…/Core/Resources/*.cs) use. It renders nothing:
// it names the embedded layout and holds the report's sections and parameter fields as plain lists.
using System.Collections.Generic;

namespace CrystalDecisions.Shared
{
    public interface IParameterField
    {
    }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    using CrystalDecisions.Shared;

    public class ReportClass
    {
        private readonly ReportDefinition reportDefinition = new ReportDefinition();
        private readonly DataDefinition dataDefinition = new DataDefinition();

        public virtual string ResourceName { get; set; }
        public virtual bool NewGenerator { get; set; }
        public virtual string FullResourceName { get; set; }
        public ReportDefinition ReportDefinition { get { return reportDefinition; } }
        public DataDefinition DataDefinition { get { return dataDefinition; } }
    }

    public class ReportDefinition
    {
        private readonly List<Section> sections = new List<Section>();
        public List<Section> Sections { get { return sections; } }
    }

    public class DataDefinition
    {
        private readonly List<IParameterField> parameterFields = new List<IParameterField>();
        public List<IParameterField> ParameterFields { get { return parameterFields; } }
    }

    public class Section
    {
    }
}
