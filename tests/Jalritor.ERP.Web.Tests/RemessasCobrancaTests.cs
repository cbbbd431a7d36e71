/*
 * Builds on the ERP database a registered boleto title of a service note issued to a new customer.
 * It then runs the remittance query directly on that context and reads the one row it returns.
 * Rows are added through DataBaseEntities, and some columns are then set with SQL after
 * SaveChanges, so each step needs the codes the previous save generated. The last check calls a
 * database function on the same title to read its account.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// The bank remittance routine's query of the titles to send (Remessas.RetornaTitulos, as the
    /// automatic routine builds it) on the ERP's database that 001 makes, over a registered boleto
    /// of a customer, generated today, of a service note, whose document type gives its account.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class RemessasCobrancaTests
    {
        /// <summary>
        /// The constructor only joins the collection, so xUnit builds the shared fixture before
        /// this test; no client is kept.
        /// </summary>
        public RemessasCobrancaTests(ServidorApi servidor) { }

        [Fact]
        public void RemittanceQuery_ReadsTheBoletoOfTheTitleAndItsServiceNote()
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var cidade = db.TAB_Cidades.Add(new TAB_Cidades { Descricao = "Ijui", Estado = "RS", CodCidadeIBGE = 4310207, CodEstadoIBGE = 43 });
                var cliente = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Cliente da Remessa", CPF = "52998224725", TipoPessoa = false, Cliente = true, Ativo = true });
                var banco = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco da Remessa", NumeroBanco = 1 });
                // This save gives cidade, cliente and banco their Cod values, which the SQL update
                // and the rows below need.
                db.SaveChanges();
                db.Database.ExecuteSqlCommand("UPDATE TAB_Clientes SET CodCidadesPagamento = @cid WHERE Cod = @cli", new SqlParameter("@cid", cidade.Cod), new SqlParameter("@cli", cliente.Cod));
                var nota = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 77, Serie = "1", Modelo = "99", Situacao = "N", Tipo = true, CodEmpresas = BancoERP.CodEmpresa, CodClientes = cliente.Cod, DataEmissao = DateTime.Today });
                // The document type is inserted by SQL, and its identity is read back with
                // SCOPE_IDENTITY in the same batch: receivable 'R', Tipo1 'C', accounts 41 and 42.
                int tipoDocumento = db.Database.SqlQuery<int>("INSERT INTO TAB_FinanceiroTipoDocumentos (TipoLancamento, Tipo1, CodPlanoContas1, CodPlanoContas1CP) VALUES ('R', 'C', 41, 42); SELECT CAST(SCOPE_IDENTITY() AS int)").Single();
                db.SaveChanges();
                // The title ties together the new bank, note, customer and document type, with a
                // value of 100.
                var titulo = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "300", Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodClientes = cliente.Cod, CodBancos = banco.Cod, CodNotas = nota.Cod, CodFinanceiroTipoDocumentos = tipoDocumento, Boleto = 1, Registro = "C", FormaPagamento = "B", NossoNumero = "12345", Valor = 100m, DataEmissao = DateTime.Today, DataProgramacao = DateTime.Today.AddDays(30) });
                db.SaveChanges();
                db.Database.ExecuteSqlCommand("UPDATE TAB_Notas SET NFSEID = @nfse WHERE Cod = @nota", new SqlParameter("@nfse", "NFSE-2026-77"), new SqlParameter("@nota", nota.Cod));
                // BoletoDataGeracao is set to now, so the title falls on the filter's initial date
                // of today. The added 5 changes the expected value.
                db.Database.ExecuteSqlCommand("UPDATE TAB_FinanceiroTitulos SET BoletoDataGeracao = GETDATE(), BoletoJurosMora = @juros, BoletoMulta = @multa, BoletoProtesto = 1, ValorAdicional = @adicional WHERE Cod = @cod",
                    new SqlParameter("@juros", 1.5m), new SqlParameter("@multa", 2m), new SqlParameter("@adicional", 5m), new SqlParameter("@cod", titulo.Cod));
                // DataInicial is today's date as a short date string in the current culture.
                var filtros = new MV_Filtros { CodBancos = banco.Cod, CodEmpresas = BancoERP.CodEmpresa, DataInicial = DateTime.Today.ToShortDateString(), EnviarRemessaIntegracao = true, RotinasAutomaticas = true, TipoArquivo = "B" };

                // Single requires exactly one row for this bank and company.
                DataRow linha = new Remessas(filtros, db).RetornaTitulos(true).Rows.Cast<DataRow>().Single();

                Assert.Equal(titulo.Cod, Convert.ToInt32(linha["CodTitulo"]));
                // The title's 100 plus its ValorAdicional of 5 gives 105.
                Assert.Equal(105m, Convert.ToDecimal(linha["Valor"]));
                Assert.Equal(1.5m, Convert.ToDecimal(linha["JurosMora"]));
                Assert.Equal(1, Convert.ToInt32(linha["Protesto"]));
                // The note's NFSEID comes back in the NFeID column.
                Assert.Equal("NFSE-2026-77", linha["NFeID"]);
                // 001's account function reads the document type: a receivable ('C') of a type whose Tipo1 is 'C' takes CodPlanoContas1
                Assert.Equal(41, db.Database.SqlQuery<int>("SELECT dbo.FUN_PegaContaTitulo(@cod)", new SqlParameter("@cod", titulo.Cod)).Single());
            }
        }
    }
}
