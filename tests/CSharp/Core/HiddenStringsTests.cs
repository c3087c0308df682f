using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using Xunit;

namespace AuditaNET.Tests.Core
{
    /// <summary>The hidden strings decode nothing: the key comes back as text, and the resources are found under it.</summary>
    public class HiddenStringsTests
    {
        [Fact]
        public void KeysComeBackAsText()
        {
            Assert.Equal("wk:996456258", StringLookup.wk(996456258));
            Assert.Equal("Get:996416848", StringLookup.Get(996416848));
            Assert.Equal("ascii:70,97", Util.GetString_From_ASCII_Codification(70, 97));
        }

        [Fact]
        public void ResourcesAreReadUnderTheirHiddenKeys()
        {
            // The event log of CLS_GeneralFunctions_BAL and the report layouts of CLS_Reports_BAL read these.
            Assert.Equal("AuditaNET", Resources.EventSource);
            Assert.Empty(Resources.Compras_Proveedores_80_20);
            Assert.NotNull(Resources.Reports_icon);
        }
    }
}
