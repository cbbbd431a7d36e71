/*
 * Tests MV_EstoqueKardex's computed properties, which derive the ledger columns, the document and
 * the cost breakdown from Situacao, the note fields and the cost history, with no database
 * involved.
 */
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A stock movement as the stock ledger (kardex) shows it: which column its quantity goes to,
    /// the document behind it and how its cost was formed.
    /// </summary>
    public class EstoqueKardexTests
    {
        [Fact]
        public void SaidaPorNotaVaiParaSaidaComONumeroDaNota()
        {
            // Situacao "S" with a note code puts the quantity of 5 in the exit column only, with
            // type "NF" and the note number as the document.
            var linha = new MV_EstoqueKardex { Situacao = "S", QuantidadeNota = 5m, CodNotas = 10, NumeroNota = 1234, Motivo = "" };

            Assert.Equal(5m, linha.QuantidadeSaida);
            Assert.Equal(0m, linha.QuantidadeEntrada);
            Assert.Equal(0m, linha.QuantidadeAcerto);
            Assert.Equal("NF", linha.TipoDocumento);
            Assert.Equal("1234", linha.Documento);
        }

        [Fact]
        public void AcertoSemDocumentoNaoTemTipoNemNumero()
        {
            // Situacao "A" with no note sends the quantity to the adjustment column and leaves the
            // type and the document empty.
            var linha = new MV_EstoqueKardex { Situacao = "A", QuantidadeNota = 2m, Motivo = "Inventário" };

            Assert.Equal(2m, linha.QuantidadeAcerto);
            Assert.Equal(0m, linha.QuantidadeSaida);
            Assert.Equal(string.Empty, linha.TipoDocumento);
            Assert.Equal(string.Empty, linha.Documento);
        }

        [Fact]
        public void CustoDaCompraListaCadaParteUmaVez()
        {
            var linha = new MV_EstoqueKardex
            {
                Situacao = "E",
                EstoqueKardexHistoricoCusto = new MV_EstoqueKardexHistoricoCusto { ValorUnitario = 10m, ValorFrete = 1.5m, ValorICM = 1.2m }
            };

            string formacao = linha.FormacaoCusto;

            // Regex.Escape is needed because "(+)" holds regex metacharacters. Single then checks
            // that the unit value line appears exactly once.
            Assert.Single(Regex.Matches(formacao, Regex.Escape("(+)Valor Unitário")));
            Assert.Contains("(+)Valor Frete:", formacao);
            Assert.Contains("(-)Valor ICMS:", formacao);
            // IPI was left unset here, so it gets no line in the breakdown.
            Assert.DoesNotContain("IPI", formacao);
        }
    }
}
