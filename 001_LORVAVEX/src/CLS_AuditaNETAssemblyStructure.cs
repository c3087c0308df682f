// The AuditaNET satellite as Chk_Net installs it into a project: 002's CLS_AppExtAssemblyInfo lists this class and
// creates it to install (register in the project) or uninstall the satellite.
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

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
    }
}
