/*
 * Checks that the DARE model filled from a collection guide names the issuer as taxpayer. The
 * private filling method is reached by reflection on Envio and run on a guide whose issuer and
 * recipient differ, so a swap between them would show in cnpj and razaoSocial.
 */
using System;
using System.Reflection;
using Jalritor.Integracoes.GuiaRecolhimento.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class GuiaRecolhimentoTests
    {
        [Fact]
        public void DARE_TheTaxpayerIsTheIssuerNotTheRecipient()
        {
            var guia = new GuiaRecolhimento.Entidades.GuiaRecolhimento
            {
                Receita = "100048", DataReferencia = new DateTime(2025, 5, 1), DataVencimento = new DateTime(2025, 6, 10), ValorTotal = 150m,
                CnpjEmitente = "11222333000181", RazaoSocialEmitenteConvenio = "Emitente Ltda", EnderecoEmitente = "Rua A, 1",
                CnpjDestinatario = "44555666000199", RazaoSocialDestinatario = "Destinatario SA"
            };
            // The name must match the method exactly. If it changes, GetMethod returns null and
            // the Invoke below fails with a NullReferenceException.
            var popular = typeof(GuiaRecolhimento.DARE.Envio).GetMethod("PupularDadosDARE", BindingFlags.Instance | BindingFlags.NonPublic);

            var dare = (GuiaRecolhimento.DARE.Model.DARE)popular.Invoke(new GuiaRecolhimento.DARE.Envio(new Configuracao()), new object[] { guia });

            Assert.Equal("11222333000181", dare.cnpj);
            Assert.Equal("Emitente Ltda", dare.razaoSocial);
        }
    }
}
