namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
{
    /// <summary>Tipos de opción de Minetra que abre un botón (CLS_ButtonInfo.MinetraOptionType).
    /// In C# because 001 names the subset option both Subset and SubSet, which one Visual Basic enum cannot declare;
    /// both spellings share one value.</summary>
    public class CLS_OptionTypeInfo
    {
        public enum eMinetraElement
        {
            NoMinetraElement = 0,
            Subset = 1, SubSet = Subset,
            WebPage = 2,
            Runable = 3,
            FormatPrint = 4,
            OptionAud = 5,
            OptionSatCore = 6
        }
    }
}
