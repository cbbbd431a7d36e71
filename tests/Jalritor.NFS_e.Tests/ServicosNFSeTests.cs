/*
 * Checks how ServicosNFSe reads the services file beside the program. The test overwrites that
 * file with its own entries, then checks which requested cities come back and in what order. It
 * also checks how a single URL fills every operation and which cancellation reasons each provider
 * returns. Dispose writes back the file content that was read when the instance was created.
 */
using System;
using System.IO;
using System.Linq;
using Jalritor.NFS_e;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// xUnit does not run classes of the same collection in parallel. That matters here because the
    /// test rewrites a file shared by every user of the services list.
    /// </summary>
    [Collection("Fabrica")]
    public class ServicosNFSeTests : IDisposable
    {
        // The services file as shipped, put back after the test.
        private readonly string _enviado = File.ReadAllText(ServicoMunicipalLocal.ArquivoServicos);

        public void Dispose()
        {
            // xUnit creates a new instance for each test, so _enviado holds the file as it was
            // just before this test ran.
            File.WriteAllText(ServicoMunicipalLocal.ArquivoServicos, _enviado);
        }

        [Fact]
        public void CidadesConfiguradasCarregamServicoEMotivosDoProvedor()
        {
            // Campinas on the DSF layout with one endpoint for every operation; Maringá on
            // ISSe with its own URLs; a city with no entry is left out.
            File.WriteAllText(ServicoMunicipalLocal.ArquivoServicos,
                @"<ServicosNFSe>
                    <ServicoNFSe CodMunicipioIBGE=""3509502"" Ambiente=""1"" URLUnica=""http://127.0.0.1:1/dsf"">
                      <Provedor>IssDSF_1_0</Provedor>
                    </ServicoNFSe>
                    <ServicoNFSe CodMunicipioIBGE=""4115200"" Ambiente=""1"">
                      <URLRecepcionarLoteRPS>http://127.0.0.1:1/isse</URLRecepcionarLoteRPS>
                      <Provedor>Isse_2_01</Provedor>
                    </ServicoNFSe>
                  </ServicosNFSe>");

            // The codes are requested in the order 3509502, 9999999, 4115200. Code 9999999 has no
            // entry, so the result has two elements, in the order the codes were requested.
            var servicos = new ServicosNFSe().RetornaServicosNFSe(new System.Collections.Generic.List<int?> { 3509502, 9999999, 4115200 });

            Assert.Equal(new[] { Provedor.IssDSF_1_0, Provedor.Isse_2_01 }, servicos.Select(s => s.Provedor).ToArray());
            // Only URLUnica is set for the DSF city, yet the cancel and lot-consult addresses both
            // come back as that one URL.
            Assert.Equal("http://127.0.0.1:1/dsf", servicos[0].URLCancelarNfse);
            Assert.Equal("http://127.0.0.1:1/dsf", servicos[0].URLConsultarLoteRPS);
            Assert.Equal("http://127.0.0.1:1/isse", servicos[1].URLRecepcionarLoteRPS);
            // The Isse entry has no URLUnica and names only the lot-reception URL, so the other
            // operations stay null.
            Assert.Null(servicos[1].URLCancelarNfse);

            var motivosDSF = new ServicosNFSe().RetornarMotivoCancelamentoNFSe(3509502);
            // Reasons are looked up by city, and the lists differ by the provider configured for
            // that city.
            var motivosABRASF = new ServicosNFSe().RetornarMotivoCancelamentoNFSe(4115200);
            Assert.Contains(motivosDSF, m => m.Cod == 9 && m.Descricao == "Outros");
            Assert.Equal(new[] { 1, 2, 3, 4, 5 }, motivosABRASF.Select(m => m.Cod).ToArray());
            Assert.Equal("Erro na emissão", motivosABRASF[0].Descricao);
        }
    }
}
