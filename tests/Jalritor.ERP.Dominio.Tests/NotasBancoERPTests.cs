/*
 * Builds an ERP database with the update routine the first time any test of the class runs. It
 * then seeds one sale note and one return note, both for the same product, salesperson and client,
 * and checks three reports against those rows. The constructor runs before every test, but it
 * returns early once the ERP database exists, so seeding happens only once and the keys it
 * produces are kept in static fields. Abrir opens a context whose active user is the seeded
 * manager.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The reports over the sales view V_Notas on the ERP database that the web host's start makes
    /// (001's RealizaAtualizacao.Atualizar): a sale of 10 at 100 (average cost 60, average
    /// commercial value 70) and a return of 2 of it, by salesperson ANA VENDAS to GRANJA SAO PEDRO.
    /// </summary>
    public class NotasBancoERPTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;
        /// <summary>
        /// Static because only the seeding constructor assigns them; later constructors return
        /// before that point, and instance fields would then stay at zero.
        /// </summary>
        private static int _codEmpresa, _codUsuario;

        public NotasBancoERPTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // An existing ERP database means the seed already ran, so returning here keeps the
                // single sale, return and product rows that the Assert.Single calls rely on.
                if ((int)new SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = 'ERP'", master).ExecuteScalar() > 0)
                    return;
            }
            // A new folder for each seeding run, named with a GUID in N format (32 hex digits, no
            // dashes), holds the connection file that the update routine is pointed at.
            string pasta = Path.Combine(Path.GetTempPath(), "conn-" + Guid.NewGuid().ToString("N"));
            var conn = new Jalritor.Util.Conn.Connection { DiretorioConn = pasta, Server = "127.0.0.1," + _servidor.Port, User = "sa", Password = "x" };
            conn.DataBase.Add(new Jalritor.Util.Conn.DataBase { DataBaseName = "ERP" });
            conn.Write();
            // The update routine reports problems as returned text; the assertion accepts only an
            // empty result, so seeding never goes on after a failed update.
            Assert.Equal(string.Empty, new AtualizacaoDataBase.RealizaAtualizacao { DiretorioConn = pasta }.Atualizar());

            using (var db = new DataBaseEntities(_servidor.ConnectionString("ERP")))
            {
                var cidade = db.TAB_Cidades.Add(new TAB_Cidades { Descricao = "IJUI", Estado = "RS" });
                // Saved alone first, so the city's generated Cod exists before the company,
                // salesperson and client below reference it.
                db.SaveChanges();
                var empresa = db.TAB_Empresas.Add(new TAB_Empresas { Descricao = "AGRO LOJA", CodCidades = cidade.Cod, Ativo = true });
                var vendedor = db.TAB_Funcionarios.Add(new TAB_Funcionarios { Descricao = "ANA VENDAS", CodCidades = cidade.Cod, Ativo = true });
                var grupo = db.TAB_ProdutosGrupos.Add(new TAB_ProdutosGrupos { Descricao = "FERTILIZANTES", Nivel = "01" });
                var venda = db.TAB_NaturezaOperacao.Add(new TAB_NaturezaOperacao { Descricao = "VENDA", VendaMercadorias = true, DevolucaoNotaOrigem = false });
                var devolucao = db.TAB_NaturezaOperacao.Add(new TAB_NaturezaOperacao { Descricao = "DEVOLUCAO DE VENDA", DevolucaoNotaOrigem = true });
                var usuario = db.TAB_Usuarios.Add(new TAB_Usuarios { Descricao = "GERENTE", Login = "gerente", Ativo = true });
                db.SaveChanges();
                _codEmpresa = empresa.Cod;
                _codUsuario = usuario.Cod;
                var cliente = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "GRANJA SAO PEDRO", TipoPessoa = false, Cliente = true, Ativo = true, CodCidades = cidade.Cod, CodVendedores = vendedor.Cod });
                var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = "UREIA 50KG", CodProdutosGrupos = grupo.Cod, PesoLiquido = 50m, Ativo = true });
                db.TAB_UsuariosPermissoes.Add(new TAB_UsuariosPermissoes { CodUsuarios = usuario.Cod, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios, MostraCusto = true });
                db.SaveChanges();
                // Both notes fall inside the January filters; Tipo is true on the sale note and
                // false on the return note, which uses the nature flagged as returning an origin
                // note.
                var notaVenda = db.TAB_Notas.Add(new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = cliente.Cod, CodVendedor = vendedor.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 1001, DataEmissao = new DateTime(2026, 1, 10), Situacao = "N", Tipo = true });
                var notaDevolucao = db.TAB_Notas.Add(new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = cliente.Cod, CodVendedor = vendedor.Cod, CodNaturezaOperacao = devolucao.Cod, NumeroNota = 1002, DataEmissao = new DateTime(2026, 1, 20), Situacao = "N", Tipo = false });
                db.SaveChanges();
                // Worked figures for the reports: sale 10 × 100 = 1,000, return 2 × 100 = 200, net
                // quantity 8, cost 8 × 60 = 480, commercial value 8 × 70 = 560.
                db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = notaVenda.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 10m, ValorUnitario = 100m, ValorCustoMedio = 60m, ValorMedioComercial = 70m });
                db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = notaDevolucao.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 2m, ValorUnitario = 100m, ValorCustoMedio = 60m, ValorMedioComercial = 70m });
                db.SaveChanges();
                // The notes' city, which the model maps no property for
                db.Database.ExecuteSqlCommand("UPDATE TAB_Notas SET CodCidades = @p0", cidade.Cod);
            }
        }

        /// <summary>
        /// Each test gets its own context, with the seeded user set as UsuarioAtivo, found by the
        /// key kept from the seeding run.
        /// </summary>
        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString("ERP"));
            db.UsuarioAtivo = db.TAB_Usuarios.Find(_codUsuario);
            return db;
        }

        [Fact]
        public void RelatorioDeClientesDoPainelDeVendasListaAVendaMenosADevolucao()
        {
            // Returns a delegate that puts the configuration back; the finally block calls it even
            // when the report throws.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            var sessao = RequisicaoWeb.AbrirComSessao("vendas", "Relatorio.aspx");
            string relatorio;
            try
            {
                using (var db = Abrir())
                {
                    var painel = new System.Web.UI.UpdatePanel();
                    new System.Web.UI.Page().Controls.Add(painel);
                    new Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.Clientes(painel, db).GerarImpressao(new MV_FiltrosConsultas
                    {
                        PainelTela = Enumerados.PainelTela.Clientes,
                        NivelGrid = (int)Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.Enumerados.NivelGrid.Clientes,
                        Agrupamento = Enumerados.Agrupamento.Mensal,
                        AnaliseProdutos = Enumerados.AnaliseProdutos.Valor,
                        DataInicial = "01/01/2026",
                        DataFinal = "31/01/2026",
                        CodEmpresas = _codEmpresa.ToString(),
                        ConsiderarDevolucoes = true
                    });
                }
                // Takes the one MemoryStream among the session's values, throwing if there is none
                // or more than one, and decodes its bytes as ISO-8859-1 text.
                relatorio = System.Text.Encoding.GetEncoding("ISO-8859-1").GetString(Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<MemoryStream>().Single().ToArray());
            }
            finally
            {
                // Clears the request context set up for the session so that later tests in the
                // process don't see it, then restores the configuration.
                System.Web.HttpContext.Current = null;
                configuracao();
            }
            // 1000 sold less 200 returned; the margin at the average commercial value: (800 - 560) / 800.
            Assert.Matches(@"GRANJA SAO PEDRO \|  \| 10/01/2026 \| Jan/26 \| 800[,.]0+ \| 30[,.]0%", relatorio);
        }

        [Fact]
        public void PainelDeVendedoresSomaAsNotasDoVendedor()
        {
            using (var db = Abrir())
            {
                // No panel is passed here; Assert.Single requires exactly one salesperson row for
                // the seeded company in January.
                var linha = Assert.Single(new Vendedores(null, db).RetornaDadosTela(new FiltrosVendedores { CodEmpresas = new List<int> { _codEmpresa },
                    DataInicial = new DateTime(2026, 1, 1), DataFinal = new DateTime(2026, 1, 31) }));
                Assert.Equal("ANA VENDAS", linha.Vendedor);
                // Sales and returns stay in separate columns, 1,000 and 200, while the cost uses
                // the net 8 units at 60, and the note count covers only the sale note.
                Assert.Equal(1000m, linha.ValorVendas);
                Assert.Equal(200m, linha.ValorDevolucoes);
                Assert.Equal(480m, linha.Custo);
                Assert.Equal(1, linha.QuantidadeNotas);
            }
        }

        [Fact]
        public void AuxiliarDeComprasSomaAsQuantidadesDasNotas()
        {
            using (var db = Abrir())
            {
                // One period, with sequence 1, covering January; Assert.Single requires the seed's
                // one product to be the only row.
                var linha = Assert.Single(new Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.AuxiliarCompras(db).CarregarDados(new FiltrosAuxiliarCompras
                {
                    CodEmpresas = new List<int> { _codEmpresa },
                    Periodos = new List<Periodo> { new Periodo { SequencialPeriodo = 1, DataInicial = new DateTime(2026, 1, 1), DataFinal = new DateTime(2026, 1, 31) } }
                }));
                Assert.Equal("UREIA 50KG", linha.Descricao);
                // Quantities, not values: 10 sold less 2 returned gives 8.
                Assert.Equal(8m, linha.TotalVendas);
            }
        }
    }
}
