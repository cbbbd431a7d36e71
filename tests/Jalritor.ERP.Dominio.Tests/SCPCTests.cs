using System.Reflection;
using Jalritor.SCPC.Entidades;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The credit bureau query data that 014 hands to 023.
    /// </summary>
    public class SCPCTests
    {
        private static int TipoPessoa(DadosConsultaSCPC dados) =>
            (int)typeof(DadosConsultaSCPC).GetProperty("TipoPessoa", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dados);

        [Fact]
        public void CnpjComZerosAEsquerdaEPessoaJuridica()
        {
            // 00.000.000/0001-91: its last eleven digits also make a valid CPF.
            Assert.Equal(2, TipoPessoa(new DadosConsultaSCPC { CPFCNPJ = "00000000000191" }));
            Assert.Equal(1, TipoPessoa(new DadosConsultaSCPC { CPFCNPJ = "00000000191" }));
        }
    }
}
