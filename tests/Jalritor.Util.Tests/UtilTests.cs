using System.IO;
using Jalritor.Util.Mensagens;
using Xunit;

namespace Jalritor.Util.Tests
{
    public class UtilTests
    {
        [Fact]
        public void ObterInformacaoAdicional_ReadsTheOptionsExtraText()
        {
            Assert.StartsWith("A opção por Fora/Base Única", InformacaoAdicionalAttribute.ObterInformacaoAdicional(TipoCalculoDIFAL.PorForaBaseUnica));
            Assert.Equal(string.Empty, InformacaoAdicionalAttribute.ObterInformacaoAdicional(BaseCalculoDIFAL.BaseICMS));
        }

        [Fact]
        public void GerarQRCode_GivesAJpegAndNothingForEmptyText()
        {
            using (MemoryStream imagem = QRCodeHelper.GerarQRCode("00020126580014BR.GOV.BCB.PIX", 180, 0))
            {
                var bytes = imagem.ToArray();
                Assert.Equal(0xFF, bytes[0]);
                Assert.Equal(0xD8, bytes[1]);
            }
            Assert.Null(QRCodeHelper.GerarQRCode(""));
        }
    }
}
