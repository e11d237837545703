using bradavel.foundation.network;
using bradavel.languages.foundation.translate;
using Xunit;

namespace Libraries.Tests
{
    public class TranslateTests
    {
        [Fact]
        public void WithoutInternetTheTextComesBackUntranslated()
        {
            Assert.False(clsNetwork.HasInternetConnection());
            Assert.Equal("Prüfung bestanden", new clsGoogle().Translate("Prüfung bestanden", "de", "en"));
        }
    }
}
