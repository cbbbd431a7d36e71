/*
 * Tests snapshot capture from an Intelbras camera over HTTP, with a stub standing in for the
 * camera. The second test disposes of the stub before the call, so its URL has nothing listening,
 * and the failed connection must surface as a RegraDeNegocioException.
 */
using System.Text;
using Jalritor.Integracoes.Cameras.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class CamerasTests
    {
        private static Cameras.Cameras Camera(string url)
        {
            return new Cameras.Cameras(new Configuracao { Endereco = url, Usuario = "admin", Senha = "s3nha", TipoIntegracaoCamera = TipoIntegracaoCamera.Intelbras });
        }

        [Fact]
        public void CapturarImagem_Intelbras_ReadsTheSnapshot()
        {
            using (var servidor = new ServidorLocal(200, "JPEG-bytes"))
            {
                // The snapshot body is expected back unchanged as raw bytes from
                // /cgi-bin/snapshot.cgi.
                var imagem = Camera(servidor.Url).CapturarImagem();

                Assert.Equal("/cgi-bin/snapshot.cgi", servidor.Requisicoes[0].Caminho);
                Assert.Equal("JPEG-bytes", Encoding.UTF8.GetString(imagem));
            }
        }

        [Fact]
        public void CapturarImagem_CameraUnreachable_IsABusinessError()
        {
            string url;
            using (var servidor = new ServidorLocal(200, ""))
                url = servidor.Url;

            Assert.Throws<RegraDeNegocioException>(() => Camera(url).CapturarImagem());
        }
    }
}
