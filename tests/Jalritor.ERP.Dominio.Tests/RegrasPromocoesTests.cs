/*
 * Tests promotion pricing. A helper seeds promotion rules with optional company links. One test
 * checks which rules RetornaRegras picks for a product and company today. One checks the
 * arithmetic of CalculaValorTotal. One checks that an order item's two rule keys load their two
 * navigation properties. The constructor ensures the ERP database and the two promotion tables
 * exist, creating them only when missing.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A sale priced by its promotion rules: the rules the sale's products and company take from
    /// the database (on the SQL Server stand-in), and an item's total under its price, promotion
    /// and discounts.
    /// </summary>
    public class RegrasPromocoesTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public RegrasPromocoesTests(SqlServerStub servidor)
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
                // DataInicial and DataFinal bound the period that the selection test compares with
                // today.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasPromocoes') IS NULL CREATE TABLE TAB_RegrasPromocoes (Cod int IDENTITY(1,1) PRIMARY KEY, Ativo bit NULL, CodProdutos int NULL, CodProdutosGrupos int NULL, DataInicial datetime NULL, DataFinal datetime NULL, DataUltimaAlteracao datetime NULL, PercentualDescontoUnitario decimal(9,6) NULL, QuantidadeMinima decimal(19,4) NULL, QuantidadeItensPromocionais int NULL, ValorDescontoUnitario decimal(19,4) NULL, PrazoMaximo int NULL, ConsiderarRegraPorProduto bit NULL, CodProdutosMarcas int NULL, CodProdutosPrecosTipos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasPromocoesEmpresas') IS NULL CREATE TABLE TAB_RegrasPromocoesEmpresas (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NULL, CodRegrasPromocoes int NULL)");
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Inserts one rule for one product with a 10% unit discount and minimum quantity 1, then
        /// one company link per entry in empresas. No entries gives a rule with no company link.
        /// </summary>
        private static int Regra(DataBaseEntities db, bool ativo, int codProdutos, DateTime inicio, DateTime fim, params int[] empresas)
        {
            var regra = new TAB_RegrasPromocoes { Ativo = ativo, CodProdutos = codProdutos, DataInicial = inicio, DataFinal = fim, PercentualDescontoUnitario = 10m, QuantidadeMinima = 1m };
            db.Set<TAB_RegrasPromocoes>().Add(regra);
            // This first SaveChanges fills regra.Cod, which every company link needs before it is
            // added.
            db.SaveChanges();
            foreach (int empresa in empresas)
                db.Set<TAB_RegrasPromocoesEmpresas>().Add(new TAB_RegrasPromocoesEmpresas { CodEmpresas = empresa, CodRegrasPromocoes = regra.Cod });
            db.SaveChanges();
            return regra.Cod;
        }

        [Fact]
        public void VendaRecebeAsRegrasAtivasDoProdutoNaEmpresaENoPeriodo()
        {
            // Whole days are used so that a rule running from hoje to hoje covers today.
            DateTime hoje = DateTime.Now.Date;
            int daEmpresa, semEmpresa;
            using (var db = Abrir())
            {
                // Six rules are seeded. Only the one linked to company 1 and the one with no
                // company should be picked. The rules linked only to company 2, inactive, ended
                // yesterday, or for product 20 must be left out.
                daEmpresa = Regra(db, true, 10, hoje.AddDays(-1), hoje.AddDays(1), 1);
                // Start and end both equal today, so today lies inside the period.
                semEmpresa = Regra(db, true, 10, hoje, hoje);
                Regra(db, true, 10, hoje.AddDays(-1), hoje.AddDays(1), 2);
                Regra(db, false, 10, hoje.AddDays(-1), hoje.AddDays(1));
                Regra(db, true, 10, hoje.AddDays(-10), hoje.AddDays(-1));
                Regra(db, true, 20, hoje.AddDays(-1), hoje.AddDays(1));
            }

            List<int> regras;
            using (var db = Abrir())
                regras = new RegrasPromocoesHelpers(db).RetornaRegras(new List<int> { 10 }, 1).Select(r => r.Cod).OrderBy(c => c).ToList();

            Assert.Equal(new[] { daEmpresa, semEmpresa }, regras);
        }

        [Fact]
        public void ItemPrecificadoComPromocaoEDescontos()
        {
            // 3 x 10.00 = 30.00; promotion 1.00 a unit: 27.00; 10 %: 24.30; unit discount 0.50:
            // 22.80; surcharge 0.20 a unit: 23.40.
            decimal total = new RegrasPromocoesHelpers(ContextoSemServidor.Abrir()).CalculaValorTotal(3m, 10m, 10m, 0.5m, 1m, 0.2m);

            // Decimal equality ignores scale, so this compares value only.
            Assert.Equal(23.40m, total);
        }

        [Fact]
        public void ItemDoPedidoCarregaARegraDaPromocaoEADoItemSemSaldo()
        {
            DateTime hoje = DateTime.Now.Date;
            int promocao, semSaldo, codItem;
            using (var db = Abrir())
            {
                // TAB_PedidosItens is created from the model inside this test, because the
                // constructor makes only the two promotion tables.
                TabelasDoModelo.Criar(db, typeof(TAB_PedidosItens));
                promocao = Regra(db, true, 30, hoje, hoje);
                // Two distinct rules are used so each navigation property can be matched to its
                // own key.
                semSaldo = Regra(db, true, 31, hoje, hoje);
                var item = new TAB_PedidosItens { Item = 1, CodProdutos = 30, Quantidade = 1m, CodRegrasPromocoes = promocao, CodRegrasPromocoesItemSemSaldo = semSaldo };
                db.Set<TAB_PedidosItens>().Add(item);
                db.SaveChanges();
                codItem = item.Cod;
            }

            using (var db = Abrir())
            {
                // Find in a fresh context loads the item from the database. The assertions rely on
                // the two navigation properties being loaded when accessed.
                var item = db.Set<TAB_PedidosItens>().Find(codItem);
                Assert.Equal(promocao, item.TAB_RegrasPromocoes.Cod);
                // TAB_RegrasPromocoes_ItemSemSaldo must follow CodRegrasPromocoesItemSemSaldo, not
                // the main promotion key.
                Assert.Equal(semSaldo, item.TAB_RegrasPromocoes_ItemSemSaldo.Cod);
            }
        }
    }
}
