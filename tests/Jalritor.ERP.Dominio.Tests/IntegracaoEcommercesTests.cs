using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using TipoProdutos = Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Tipo;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The store integrations' products on the context over the SQL Server stand-in: a local product
    /// tied to a store's product and variant by their codes, the listing of the products integrated
    /// or not with a store, and a product sent to a store whose type has no client (it comes back
    /// as sent) and recorded.
    /// </summary>
    public class IntegracaoEcommercesTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public IntegracaoEcommercesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // The tables as the model describes them (its own CREATE TABLE script)
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_Produtos", "TAB_ProdutosECommerce", "TAB_ProdutosECommerceVariantes", "TAB_ECommerce", "TAB_ConfiguradorGeral", "TAB_ProdutosGradeTipo" })
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase).Value.TrimEnd(';'));

                // The rest of the model once (the stock of the store's companies reads many of its
                // tables); a name another schema took first is skipped
                if (db.Database.SqlQuery<int>("SELECT COUNT(*) FROM sys.tables").First() < 100)
                    foreach (Match criar in Regex.Matches(script, @"create table \[[a-z]+\]\.\[[A-Za-z0-9_]+\] \([\s\S]*?\);", RegexOptions.IgnoreCase))
                    {
                        try { db.Database.ExecuteSqlCommand(criar.Value.TrimEnd(';')); }
                        catch (SqlException) { }
                    }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        private int NovoProduto(string descricao)
        {
            using (var db = Abrir())
            {
                var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = descricao, Ativo = true });
                db.SaveChanges();
                return produto.Cod;
            }
        }

        [Fact]
        public void ProdutoAssociadoComVarianteGravaOVinculoEAVarianteDaLoja()
        {
            int codProduto = NovoProduto("Camiseta");
            using (var db = Abrir())
                new AssociarProdutos(db).Associar(new MV_ProdutosAssociar
                {
                    CodProdutos = codProduto, CodECommerces = 31, TipoECommerce = TipoECommerce.NuvemShop, CodProdutosGradeTipo = 4,
                    DescricaoProdutoECommerce = "Camiseta", CodigoProdutoIntegracao = "P-900", CodigoVarianteIntegracao = "V-901"
                });

            using (var db = Abrir())
            {
                var vinculo = db.TAB_ProdutosECommerce.Single(x => x.CodProdutos == codProduto);
                Assert.Equal(31, vinculo.CodECommerce);
                Assert.Equal("P-900", vinculo.CodigoProdutoIntegracao);
                // The same description as the product's is not repeated on the link
                Assert.Equal("", vinculo.Descricao);
                var variante = db.TAB_ProdutosECommerceVariantes.Single(x => x.CodProdutosECommerce == vinculo.Cod);
                Assert.Equal("V-901", variante.CodigoVarianteIntegracao);
                Assert.Equal(4, variante.CodProdutosGradeTipo);
            }
        }

        [Fact]
        public void VinculoSemCodigoDaLojaRecebeSoOCodigo()
        {
            int codProduto = NovoProduto("Boné");
            int codVinculo;
            using (var db = Abrir())
            {
                var vinculo = db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = codProduto, CodECommerce = 32, CodigoProdutoIntegracao = "", Descricao = "Boné da loja" });
                db.SaveChanges();
                codVinculo = vinculo.Cod;
            }

            using (var db = Abrir())
                new AssociarProdutos(db).Associar(new MV_ProdutosAssociar
                {
                    CodProdutos = codProduto, CodECommerces = 32, TipoECommerce = TipoECommerce.NuvemShop,
                    DescricaoProdutoECommerce = "Outra descrição", CodigoProdutoIntegracao = "P-77"
                });

            using (var db = Abrir())
            {
                var vinculo = db.TAB_ProdutosECommerce.Single(x => x.CodProdutos == codProduto);
                Assert.Equal(codVinculo, vinculo.Cod);
                Assert.Equal("P-77", vinculo.CodigoProdutoIntegracao);
                Assert.Equal("Boné da loja", vinculo.Descricao);
            }
        }

        [Fact]
        public void ListagemSeparaProdutosIntegradosDosNaoIntegradosDaLoja()
        {
            int codLoja, integrado = NovoProduto("Tênis integrado"), naoIntegrado = NovoProduto("Tênis sem vínculo"), semCodigo = NovoProduto("Tênis sem código");
            using (var db = Abrir())
            {
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { UsarControleGrade = false });
                var loja = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.TrayCommerce });
                db.SaveChanges();
                codLoja = loja.Cod;
                db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = integrado, CodECommerce = codLoja, CodigoProdutoIntegracao = "T-1" });
                db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = semCodigo, CodECommerce = codLoja, CodigoProdutoIntegracao = "" });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var consulta = new ConsultaProdutos(codLoja, db);
                var integrados = consulta.CarregarDadosQuery(new FiltrosProdutosConsultar { Origem = Origem.ERP, TipoProdutos = TipoProdutos.Integrados, Pesquisa = "Tênis" }).Select(x => x.Cod).ToList();
                var naoIntegrados = consulta.CarregarDadosQuery(new FiltrosProdutosConsultar { Origem = Origem.ERP, TipoProdutos = TipoProdutos.NaoIntegrados, Pesquisa = "Tênis" }).Select(x => x.Cod).ToList();

                Assert.Equal(new[] { integrado }, integrados);
                // A link without the store's code is not integrated yet
                Assert.Equal(new[] { naoIntegrado, semCodigo }.OrderBy(c => c), naoIntegrados);
            }
        }

        [Fact]
        public void ProdutoIntegradoGravaOVinculoEAVarianteUnicaComADataDaIntegracao()
        {
            int codProduto = NovoProduto("Chinelo"), codLoja;
            using (var db = Abrir())
            {
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { UsarControleGrade = false });
                var loja = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.PortalCliente });
                db.SaveChanges();
                codLoja = loja.Cod;
            }

            using (var db = Abrir())
                new IntegrarProduto(new ECommerceConfiguracao { Cod = codLoja, Tipo = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce.PortalCliente }, db)
                    .Integrar(codLoja, new List<FiltrosProdutosIntegrar> { new FiltrosProdutosIntegrar { Cod = codProduto } }, OrigemIntegracao.Modal);

            using (var db = Abrir())
            {
                var vinculo = db.TAB_ProdutosECommerce.Single(x => x.CodProdutos == codProduto && x.CodECommerce == codLoja);
                Assert.NotNull(vinculo.DataIntegracao);
                Assert.Null(vinculo.ErroIntegracao);
                // A product without grade goes to the store as its single variant
                var variante = db.TAB_ProdutosECommerceVariantes.Single(x => x.CodProdutosECommerce == vinculo.Cod);
                Assert.Null(variante.CodProdutosGradeTipo);
                Assert.NotNull(variante.DataIntegracao);
            }
        }

        [Fact]
        public void MaisDe25ProdutosDistintosSaoRecusadosAntesDeIrALoja()
        {
            int codLoja;
            using (var db = Abrir())
            {
                var loja = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.PortalCliente });
                db.SaveChanges();
                codLoja = loja.Cod;
            }

            var produtos = Enumerable.Range(1, 26).Select(c => new FiltrosProdutosIntegrar { Cod = c }).ToList();
            using (var db = Abrir())
            {
                var erro = Assert.Throws<Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException>(() =>
                    new IntegrarProduto(new ECommerceConfiguracao { Cod = codLoja, Tipo = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce.PortalCliente }, db)
                        .Integrar(codLoja, produtos, OrigemIntegracao.Modal));
                Assert.Equal("Podem ser selecionados no máximo 25 diferentes produtos.", erro.Message);
                Assert.False(db.TAB_ProdutosECommerce.Any(x => x.CodECommerce == codLoja));
            }
        }
    }
}
