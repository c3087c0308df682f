namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Formatos con que CLS_LoaderDataSet nombra los documentos que agrega.
    /// </summary>
    public static class Constants
    {
        /// <summary>Documento adicional de un egreso: su identificador y el número del documento (desde 1).</summary>
        public const string formatoDoc = "{0}-{1}";
    }
}
