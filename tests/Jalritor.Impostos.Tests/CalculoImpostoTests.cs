/*
 * Runs CalculoImposto.Calcular on small in-memory sales and checks the figures it returns for each
 * item, in item order. NovaVenda builds the base case: one item of 10 × 100 from a company in SP,
 * with the ICMS rule passed in. VendaConsumidorFinalMG adds the DIFAL settings and VendaTributada
 * the IPI/PIS/COFINS settings on top of it. Each test changes a few fields before calculating.
 * Null writable string properties of the main records are set to empty, so the calculation sees
 * them as the database would hand them over.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Impostos;
using Jalritor.Impostos.Cadastros;
using Jalritor.Impostos.Impostos;
using Xunit;

namespace Jalritor.Impostos.Tests
{
    public class CalculoImpostoTests
    {
        // One item of 1000.00 sold by a company in SP under the normal regime; the ICMS rule is
        // chosen on the item.
        private static Venda NovaVenda(string estadoCliente, RegraICMS regra)
        {
            var venda = new Venda();
            // The only company in the sale, Cod 1, matching the CodEmpresa of every item.
            venda.Empresa.Add(new Empresa { Cod = 1, Estado = "SP", CodigoRegimeTributario = CodigoRegimeTributario.RegimeNormal });
            // A legal person with an empty state registration; the state chosen by each test
            // decides whether the sale stays in SP or goes out to MG.
            venda.Cliente = new Cliente { Cod = 1, Estado = estadoCliente, TipoPessoa = TipoPessoa.Juridica, InscricaoEstadual = "" };
            // Four CFOPs: 5102/6102 for own ICMS inside/outside the state and 5403/6403 for ST;
            // the tests expect 5102 for CST 00 to SP and 6403 for CST 10 to MG.
            venda.NaturezaOperacao = new NaturezaOperacao { Cod = 1, Tipo = TipoNaturezaOperacao.Saida, VendaMercadorias = true, CFOPDentroUF = "5102", CFOPForaUF = "6102", CFOPDentroUFST = "5403", CFOPForaUFST = "6403", CSTDentroEstado = "00", CSTForaEstado = "00", FinalidadeNFe = Jalritor.Util.FinalidadeNF.NFeNormal, NFSeReterINSS = false, NFSeReterIRRF = false, NFSeReterCSLL = false, NFSeCalcularISSQN = false };
            venda.ModeloNF = "55";
            venda.Produtos.Add(new Produto { Cod = 10, NCM = "84713012", CEST = "", CSTIPISaida = "99", CSTPISSaida = "01", CSTCofinsSaida = "01" });
            // Cod 7 is the CodRegraICMSInformada of the item below, which is how the item finds
            // this rule; a later test gives an item 99 to leave it without one.
            regra.Cod = 7;
            regra.BuscaAliquotaInterestadualUF = false;
            venda.RegrasICMS.Add(regra);
            // Interstate rates: any origin to SP at 18, and SP to MG at 18 internal and 12 for
            // legal and natural persons.
            venda.RegrasICMSInterestadual.Add(new RegraICMSInterestadual { EstadoOrigem = "", EstadoDestino = "SP", AliquotaICMSInterna = 18, AliquotaICMSPessoaJuridica = 18, AliquotaICMSPessoaFisica = 18 });
            venda.RegrasICMSInterestadual.Add(new RegraICMSInterestadual { EstadoOrigem = "SP", EstadoDestino = "MG", AliquotaICMSInterna = 18, AliquotaICMSPessoaJuridica = 12, AliquotaICMSPessoaFisica = 12 });
            // 10 × 100 = 1000, the item value behind the 1000 bases asserted below.
            venda.ItensVenda.Add(new ItemVenda { CodEmpresa = 1, CodProduto = 10, QuantidadeLiquida = 10, ValorUnitario = 100, CodRegraICMSInformada = 7 });
            // Only these five records are cleaned; the interstate rules and the item are left as
            // built.
            foreach (var o in new object[] { venda.Empresa[0], venda.Cliente, venda.NaturezaOperacao, venda.Produtos[0], regra })
                SemNulos(o);
            return venda;
        }

        // Text columns come from the database as empty, never null.
        private static void SemNulos(object o)
        {
            // Reflection over public properties; only writable string properties holding null are
            // changed, so values already set and non-string properties are kept.
            foreach (var p in o.GetType().GetProperties())
                if (p.PropertyType == typeof(string) && p.CanWrite && p.GetValue(o) == null)
                    p.SetValue(o, "");
        }

        [Fact]
        public void IcmsProprioDentroDoEstado()
        {
            // 1000 × 18% = 180 on the full base, with no ST or DIFAL for a sale inside SP.
            var r = new CalculoImposto(NovaVenda("SP", new RegraICMS { CST = "00", AliquotaICMS = 18, PercentualBaseCalculoICMS = 100 })).Calcular()[0];

            Assert.Equal("5102", r.CFOP);
            Assert.Equal(1000m, r.BaseCalculoICMS);
            Assert.Equal(180m, r.ValorICMS);
            Assert.Equal(0m, r.ValorICMSST);
            Assert.Equal(0m, r.ValorDifal);
        }

        [Fact]
        public void IcmsSTForaDoEstadoSomaMVAeSubtraiIcmsProprio()
        {
            // Base ST 1000 + MVA 40% = 1400; 1400 x 18% (internal rate of MG) = 252; less own ICMS 120.
            var r = new CalculoImposto(NovaVenda("MG", new RegraICMS { CST = "10", AliquotaICMS = 12, PercentualBaseCalculoICMS = 100, PercentualBaseCalculoICMSST = 100, MVA = 40 })).Calcular()[0];

            // CST 10 to another state takes the outside-state ST CFOP.
            Assert.Equal("6403", r.CFOP);
            // Own ICMS is 1000 × 12% = 120, the amount taken off the ST.
            Assert.Equal(120m, r.ValorICMS);
            Assert.Equal(1400m, r.BaseCalculoICMSST);
            Assert.Equal(132m, r.ValorICMSST);
        }

        [Fact]
        public void DesoneracaoDeficienteNaoCondutorLevaOCodigoOficial11()
        {
            // An exempt item relieved for a disabled non-driver carries reason 11 (10 is the driver's).
            var r = new CalculoImposto(NovaVenda("SP", new RegraICMS { CST = "40", AliquotaICMS = 18, PercentualBaseCalculoICMS = 100, CodigoMotivoDesoneracaoICMS = CodigoMotivoDesoneracaoICMS.Deficiente_não_Condutor })).Calcular()[0];

            Assert.Equal(180m, r.ValorICMSDesonerado);
            // The enum member's numeric value is checked, not only its name.
            Assert.Equal(11, (int)r.CodigoMotivoDesoneracaoICMS);
            Assert.Equal("Deficiente_não_Condutor", r.CodigoMotivoDesoneracaoICMS.ToString());
        }

        private static Venda VendaConsumidorFinalMG(TipoCalculoDIFAL tipo)
        {
            // Own rate 12 against a destination rate of 18, computed on the ICMS base.
            var venda = NovaVenda("MG", new RegraICMS { CST = "00", AliquotaICMS = 12, PercentualBaseCalculoICMS = 100, AliquotaInternaUFDestino = 18, TipoCalculoDIFAL = tipo, TipoBaseCalculoDIFAL = Jalritor.Util.BaseCalculoDIFAL.BaseICMS });
            // Marks the customer as a final consumer, and the operation type below is set to
            // compute the rate difference.
            venda.Cliente.ConsumidorFinal = true;
            venda.NaturezaOperacao.CalcularDiferencialAliquota = true;
            return venda;
        }

        [Fact]
        public void DifalBaseUnica()
        {
            // 1000 x (18% - 12%); the whole DIFAL goes to the destination state.
            var r = new CalculoImposto(VendaConsumidorFinalMG(TipoCalculoDIFAL.Normal)).Calcular()[0];

            // Base of 1000, the item value.
            Assert.Equal(1000m, r.BaseCalculoDifal);
            Assert.Equal(60m, r.ValorDifal);
            Assert.Equal(60m, r.ValorDifalUFDestino);
        }

        [Fact]
        public void DifalBaseDupla()
        {
            // 1000 - 120 = 880; 880 / 0.82 = 1073.17; x 18% = 193.17; less 120.
            var r = new CalculoImposto(VendaConsumidorFinalMG(TipoCalculoDIFAL.Por_Fora)).Calcular()[0];

            // The gross-up divides by 1 − 0.18 = 0.82, giving a larger DIFAL than the 60 of the
            // single base.
            Assert.Equal(73.17m, r.ValorDifal);
        }

        [Fact]
        public void DifalNaoCalculadoQuandoARegraDispensa()
        {
            var venda = VendaConsumidorFinalMG(TipoCalculoDIFAL.Normal);
            // Same sale as DifalBaseUnica, whose DIFAL is 60; the flag on its only rule brings it
            // to 0.
            venda.RegrasICMS[0].NaoCalcularDIFAL = true;

            Assert.Equal(0m, new CalculoImposto(venda).Calcular()[0].ValorDifal);
        }

        [Fact]
        public void DeducaoPercentualDeServicosEmCadaItem()
        {
            // 10% of the operation type on three services of 1000, 500 and 200.
            var venda = NovaVenda("SP", new RegraICMS { CST = "00", AliquotaICMS = 18, PercentualBaseCalculoICMS = 100 });
            // A 10% deduction on the operation type, with a CFOP for services inside the state.
            venda.NaturezaOperacao.PercentualDeducao = 10;
            venda.NaturezaOperacao.CFOPDentroUFServico = "5933";
            // The default item is removed so only the three services remain.
            venda.ItensVenda.Clear();
            foreach (var valor in new[] { 1000m, 500m, 200m })
                venda.ItensVenda.Add(new ItemVenda { CodEmpresa = 1, CodProduto = 10, QuantidadeLiquida = 1, ValorUnitario = valor, CodRegraICMSInformada = 7, Servico = true });
            var r = new CalculoImposto(venda).Calcular();

            // Results come back in item order: 10% of 1000, 500 and 200.
            Assert.Equal(new[] { 100m, 50m, 20m }, r.Select(x => x.ValorOutrasDeducoesNFSe));
        }

        private static Venda VendaTributada()
        {
            var venda = NovaVenda("SP", new RegraICMS { CST = "00", AliquotaICMS = 18, PercentualBaseCalculoICMS = 100 });
            // The company contributes IPI and has PIS at 1.65% and COFINS at 7.6%; the product has
            // IPI at 10% with CST 50, and the operation type taxes PIS and COFINS.
            venda.Empresa[0].ContribuinteIPI = true;
            venda.Empresa[0].AliquotaPIS = 1.65m;
            venda.Empresa[0].AliquotaCofins = 7.6m;
            venda.Produtos[0].AliquotaIPI = 10;
            venda.Produtos[0].CSTIPISaida = "50";
            venda.Produtos[0].PisCofins = 1;
            venda.NaturezaOperacao.TributadoPis = true;
            venda.NaturezaOperacao.TributadoCofins = true;
            return venda;
        }

        [Fact]
        public void IpiEPisCofinsSobreOValorDoItem()
        {
            var r = new CalculoImposto(VendaTributada()).Calcular()[0];

            Assert.Equal(1000m, r.BaseCalculoIPI);
            // 1000 × 10% = 100.
            Assert.Equal(100m, r.ValorIPI);
            Assert.Equal(1000m, r.BaseCalculoPis);
            // 1000 × 1.65% = 16.50 and 1000 × 7.6% = 76.
            Assert.Equal(16.50m, r.ValorPis);
            Assert.Equal(76.00m, r.ValorCofins);
        }

        [Fact]
        public void FreteForaDaBaseDoIpiSoNoItemDaRegraQueOPede()
        {
            // The first item's rule leaves its freight of 50 out of the IPI base; the second item has no rule.
            var venda = VendaTributada();
            venda.RegrasICMS[0].NaoIncluirValorFreteBaseIPI = true;
            venda.ItensVenda[0].ValorFrete = 50;
            // Code 99 matches no entry in RegrasICMS, so this item's freight stays in its IPI
            // base: 1000 + 50 = 1050.
            venda.ItensVenda.Add(new ItemVenda { CodEmpresa = 1, CodProduto = 10, QuantidadeLiquida = 10, ValorUnitario = 100, ValorFrete = 50, CodRegraICMSInformada = 99 });
            var r = new CalculoImposto(venda).Calcular();

            Assert.Equal(1000m, r[0].BaseCalculoIPI);
            Assert.Equal(1050m, r[1].BaseCalculoIPI);
        }

        [Fact]
        public void PisCofinsSemOIcmsNaBaseQuandoAEmpresaPede()
        {
            // 1000 - ICMS 180 = 820.
            var venda = VendaTributada();
            venda.Empresa[0].DiminuirValorICMSBaseCalculoPisCofinsSaida = true;
            var r = new CalculoImposto(venda).Calcular()[0];

            Assert.Equal(820m, r.BaseCalculoPis);
            // 820 × 1.65% = 13.53 and 820 × 7.6% = 62.32.
            Assert.Equal(13.53m, r.ValorPis);
            Assert.Equal(62.32m, r.ValorCofins);
        }

        [Fact]
        public void RetencaoPisCofinsPelaRegraDoItem()
        {
            // The rule retains 0.65% of PIS and 3% of COFINS on the item of 1000.
            var venda = VendaTributada();
            // Retention rule for company 1 with an empty NCM.
            venda.RegrasPisCofinsRetencao.Add(new RegraPisCofinsRetencao { CodEmpresa = 1, NCM = "", AliquotaRetencaoPis = 0.65m, AliquotaRetencaoCofins = 3, Mensagem = "" });
            var r = new CalculoImposto(venda).Calcular()[0];

            // 1000 × 0.65% = 6.50 and 1000 × 3% = 30.
            Assert.Equal(6.50m, r.ValorPisRetencao);
            Assert.Equal(30m, r.ValorCofinsRetencao);
        }
    }
}
