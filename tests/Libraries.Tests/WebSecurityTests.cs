using Xunit;

namespace Libraries.Tests
{
    public class WebSecurityTests
    {
        [Fact]
        public void EncryptDataGivesBase64AndDecryptDataGivesTheTextBack()
        {
            var security = new bradavel.web.security.clsSecurity();
            string encoded = security.EncryptData("Prüfung & Test");
            Assert.Equal("UHLDvGZ1bmcgJiBUZXN0", encoded);
            Assert.Equal("Prüfung & Test", security.DecryptData(encoded));
        }
    }
}
