// The AuditaNET satellite as Chk_Net installs it into a project: 002's CLS_AppExtAssemblyInfo lists this class and
// creates it to install or uninstall the satellite; the books it creates are the ones its business classes describe.
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core
{
    public class CLS_AuditaNETAssemblyStructure : CLS_AssemblyStructure
    {
        public override string GetAssemblyName()
        {
            return "AuditaNET";
        }

        public override string GetAssemblyDescription()
        {
            return "Auditoría de comprobantes fiscales digitales (CFDI)";
        }

        protected override List<CLS_BookStructure> GetBooksStructure()
        {
            string name = GetAssemblyName();
            return new List<CLS_BookStructure>
            {
                new CLS_GeneralConfig_BAL().GetBookStructure(name),
                new CLS_SerieBAL().GetSeriesBookStructure(name),
                new BusinessLayer.Articulo69.CLS_Articulo69BAL().GetBookStructure(name)
            };
        }
    }
}
