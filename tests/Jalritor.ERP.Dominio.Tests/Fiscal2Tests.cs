using System;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Fiscal records built from their filters on the context over the SQL Server stand-in.
    /// </summary>
    public class Fiscal2Tests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public Fiscal2Tests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void Registro1601TotalizaOsRecebimentosPorCartaoPorInstituicao()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_BandeirasCartao (Cod int PRIMARY KEY, CodClientes int NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_Bancos (Cod int PRIMARY KEY, IntermediadorPagamento int NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_Notas (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, NumeroNota bigint NOT NULL, DataEmissao datetime NOT NULL, Situacao varchar(1) NULL, Tipo bit NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_ConhecimentosTransporte (Cod int PRIMARY KEY)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_ConhecimentosTransporteOS (Cod int PRIMARY KEY)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_FinanceiroTitulos (Cod int PRIMARY KEY, CodEmpresas int NULL, CodClientes int NULL, CodNotas int NULL, CodConhecimentosTransporte int NULL, CodConhecimentosTransporteOS int NULL, CodBandeirasCartao int NULL, Tipo varchar(1) NULL, DataEmissao datetime NULL, Valor money NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_FinanceiroRecibosPagamentosCartao (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, CodBandeirasCartao int NULL, Valor decimal(19,4) NOT NULL, DataVencimento datetime NULL, TEFDataTransacao datetime NULL)");
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_FinanceiroBancosCaixa (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodBancos int NULL, Data datetime NULL, Tipo bit NULL, Historico varchar(100) NULL, CodFinanceiroTitulosPagamentos int NULL, CodNotas int NULL, Valor money NULL)");

                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (10, 'Mercado Central'), (20, 'Credenciadora')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_BandeirasCartao (Cod, CodClientes) VALUES (5, 20)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Bancos (Cod, IntermediadorPagamento) VALUES (3, 1), (4, 0)");
                // A sale in the period and one in the next month.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, NumeroNota, DataEmissao, Situacao, Tipo) VALUES (100, 1, 10, 555, '2024-03-10', 'N', 1), (101, 1, 10, 556, '2024-04-02', 'N', 1)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConhecimentosTransporte (Cod) VALUES (7)");
                // Two equal card installments and a bank slip of the March note, the April note's card title, a CT-e's card title.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroTitulos (Cod, CodEmpresas, CodClientes, CodNotas, CodConhecimentosTransporte, CodBandeirasCartao, Tipo, DataEmissao, Valor) VALUES " +
                    "(1, 1, 10, 100, NULL, 5, 'R', '2024-03-10', 50), (2, 1, 10, 100, NULL, 5, 'R', '2024-03-10', 50), (3, 1, 10, 100, NULL, NULL, 'R', '2024-03-10', 100), " +
                    "(4, 1, 10, 101, NULL, 5, 'R', '2024-04-02', 70), (5, 1, 10, NULL, 7, 5, 'R', '2024-03-12', 80)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroRecibosPagamentosCartao (Cod, CodEmpresas, CodClientes, CodBandeirasCartao, Valor, DataVencimento, TEFDataTransacao) VALUES (1, 1, 10, 5, 30, '2024-04-15', '2024-03-15')");
                // A loose receipt on the intermediary's account, and one on an ordinary account.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroBancosCaixa (Cod, CodEmpresas, CodBancos, Data, Tipo, Historico, Valor) VALUES (1, 1, 3, '2024-03-20', 1, 'Pix avulso', 25), (2, 1, 4, '2024-03-21', 1, 'Depósito', 40)");
            }

            using (var db = Abrir())
            {
                var filtro = new FiltrosEFD { CodEmpresas = 1, DataInicial = new DateTime(2024, 3, 1), DataFinal = new DateTime(2024, 3, 31) };
                var registros = new RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Registro1601(db).Gerar(filtro).ToList();

                Assert.Equal(2, registros.Count);
                var cartao = registros.Single(r => r.CodClientesPagamento == 20);
                Assert.Null(cartao.CodClientesIntermediador);
                Assert.Equal(100m, cartao.ValorBrutoVendas);
                Assert.Equal(80m, cartao.ValorBrutoPrestacaoServico);
                Assert.Equal(30m, cartao.ValorTotalOutros);
                var semInstituicao = registros.Single(r => r.CodClientesPagamento == 0);
                Assert.Equal(25m, semInstituicao.ValorTotalOutros);
            }
        }
    }
}
