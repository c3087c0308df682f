namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Hash de los nombres de nodos y atributos que CLS_LoaderDataSet usa para elegir el caso (FNV-1a de 32 bits).
    /// </summary>
    internal static class HashHelper
    {
        public static uint ComputeHash(string Text)
        {
            uint hash = 2166136261;
            if (Text != null)
            {
                foreach (char c in Text)
                {
                    hash = (c ^ hash) * 16777619;
                }
            }
            return hash;
        }
    }
}
