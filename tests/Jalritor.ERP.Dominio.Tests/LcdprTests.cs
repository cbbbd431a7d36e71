/*
 * Checks the rural producer cash book report end to end. The constructor makes sure the ERP
 * database and the ten tables the report reads exist. The single test inserts a company, its
 * participant, two banks, three accounts, a settled title, a statement setting and six bank
 * movements. It then renders the report for one bank over a two-month period and inspects the HTML
 * table rows it produces. Linha pulls out the one row that holds a given cell, and a null result
 * shows that a movement was left out of the book.
 */
using System;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioLCDPR;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The rural producer's digital cash book report built from its filters on the context over the
    /// SQL Server stand-in.
    /// </summary>
    public class LcdprTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by the tests of the class through the class fixture. It supplies both the master
        /// connection string and the ERP one.
        /// </summary>
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// xUnit builds a new instance for each test, so every step here can be repeated: the
        /// database and each table are created only when missing.
        /// </summary>
        public LcdprTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on a connection with no database named, because ERP may not exist yet and
                // every context opened by Abrir needs it.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }

            using (var db = Abrir())
            {
                foreach (string tabela in new[]
                {
                    "TAB_Empresas (Cod int PRIMARY KEY, Descricao varchar(100) NULL, NumeroCAEPF varchar(14) NULL, InscricaoEstadual varchar(20) NULL, Endereco varchar(100) NULL, EnderecoNr varchar(10) NULL, Bairro varchar(50) NULL, CEP varchar(9) NULL, CodCidades int NULL, PercentualParticipacaoExploracaoImovel decimal(5,2) NULL)",
                    "TAB_Cidades (Cod int PRIMARY KEY, Descricao varchar(100) NULL, Estado varchar(2) NULL)",
                    "TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL, CPF varchar(14) NULL, CNPJ varchar(18) NULL, TipoPessoa bit NULL)",
                    "TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural (Cod int PRIMARY KEY, PercentualParticipacao decimal(5,2) NULL, CodEmpresas int NOT NULL, CodClientes int NOT NULL)",
                    "TAB_Bancos (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_ContabilidadePlanoContas (Cod int PRIMARY KEY, IncluirMovimentoContabilLCDPR bit NULL)",
                    "TAB_FinanceiroTitulos (Cod int PRIMARY KEY, CodClientes int NULL, TipoDocumentoLivroCaixaDigitalProdutorRural tinyint NULL)",
                    "TAB_FinanceiroTitulosPagamentos (Cod int PRIMARY KEY, CodFinanceiroTitulos int NULL)",
                    "TAB_FinanceiroBancosCaixaExtratosConfig (Cod int PRIMARY KEY, CodBancos int NOT NULL, CodPlanoContas int NOT NULL, Historico varchar(50) NULL, TipoDocumentoLivroCaixaDigitalProdutorRural tinyint NULL)",
                    "TAB_FinanceiroBancosCaixa (Cod int PRIMARY KEY, Data datetime NULL, CodEmpresas int NOT NULL, CodBancos int NULL, Numero varchar(20) NULL, Historico varchar(100) NULL, Tipo bit NULL, Valor money NULL, CodPlanoContas int NULL, CodFinanceiroTitulosPagamentos int NULL)",
                })
                {
                    // The table name is the text before the first space of the definition, e.g.
                    // TAB_Cidades. OBJECT_ID checks that name so CREATE TABLE runs only for a
                    // missing table.
                    string nome = tabela.Substring(0, tabela.IndexOf(' '));
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + nome + "') IS NULL CREATE TABLE " + tabela);
                }
            }
        }

        /// <summary>
        /// Each call returns a new context on the ERP database that the caller disposes. Reads
        /// after the inserts therefore go to the server and not to entities an earlier context
        /// tracked.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Returns the whole &lt;tr&gt;...&lt;/tr&gt; that contains celula, or null when no row
        /// does. The tempered token (?:(?!&lt;/tr&gt;).)* cannot step over a closing tag, so a
        /// match never spans two rows. Singleline lets the match cross line breaks inside a row.
        /// celula is escaped, so a cell given with its markup is matched literally.
        /// </summary>
        private static string Linha(string relatorio, string celula)
        {
            var linha = Regex.Match(relatorio, "<tr>(?:(?!</tr>).)*" + Regex.Escape(celula) + "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline);
            return linha.Success ? linha.Value : null;
        }

        [Fact]
        public void LivroCaixaTrazOsLancamentosDasContasDoLivroNosBancosEscolhidosComOSaldoEOResumoMensal()
        {
            using (var db = Abrir())
            {
                foreach (string sql in new[]
                {
                    "INSERT INTO TAB_Cidades (Cod, Descricao, Estado) VALUES (1, 'CRUZ ALTA', 'RS')",
                    "INSERT INTO TAB_Empresas (Cod, Descricao, NumeroCAEPF, CodCidades, PercentualParticipacaoExploracaoImovel) VALUES (1, 'FAZENDA BOA VISTA', '12345678000190', 1, 60)",
                    "INSERT INTO TAB_Clientes (Cod, Descricao, CPF, CNPJ, TipoPessoa) VALUES (1, 'PEDRO PRODUTOR', '11144477735', NULL, 0), (2, 'JOAO CONDOMINO', '52998224725', NULL, 0), (3, 'CEREALISTA NORTE', NULL, '11222333000181', 1)",
                    "INSERT INTO TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural (Cod, PercentualParticipacao, CodEmpresas, CodClientes) VALUES (1, 40, 1, 2)",
                    "INSERT INTO TAB_Bancos (Cod, Descricao) VALUES (1, 'CONTA RURAL'), (2, 'CAIXA INTERNO')",
                    // 10 and 11 go to the book; 12 does not.
                    "INSERT INTO TAB_ContabilidadePlanoContas (Cod, IncluirMovimentoContabilLCDPR) VALUES (10, 1), (11, 1), (12, 0)",
                    "INSERT INTO TAB_FinanceiroTitulos (Cod, CodClientes, TipoDocumentoLivroCaixaDigitalProdutorRural) VALUES (1, 3, 1)",
                    "INSERT INTO TAB_FinanceiroTitulosPagamentos (Cod, CodFinanceiroTitulos) VALUES (1, 1)",
                    "INSERT INTO TAB_FinanceiroBancosCaixaExtratosConfig (Cod, CodBancos, CodPlanoContas, Historico, TipoDocumentoLivroCaixaDigitalProdutorRural) VALUES (1, 1, 11, 'ENERGIA RURAL', 2)",
                    "INSERT INTO TAB_FinanceiroBancosCaixa (Cod, Data, CodEmpresas, CodBancos, Numero, Historico, Tipo, Valor, CodPlanoContas, CodFinanceiroTitulosPagamentos) VALUES " +
                        "(1, '2026-01-10', 1, 1, 'NF-881', 'VENDA SOJA', 1, 1000, 10, 1), " +
                        "(2, '2026-01-20', 1, 1, 'EN-01', 'ENERGIA RURAL', 0, 300, 11, NULL), " +
                        "(3, '2026-02-05', 1, 1, 'OF-07', 'OFICINA TRATOR', 0, 200, 11, NULL), " +
                        "(4, '2026-02-06', 1, 1, 'PS-01', 'RETIRADA PESSOAL', 0, 999, 12, NULL), " +
                        "(5, '2026-02-07', 1, 2, 'CX-01', 'VENDA NO CAIXA', 1, 500, 10, NULL), " +
                        "(6, '2026-03-01', 1, 1, 'NF-990', 'VENDA MILHO', 1, 700, 10, NULL)",
                })
                    db.Database.ExecuteSqlCommand(sql);
            }

            string relatorio;
            using (var db = Abrir())
            {
                // The period covers only the first two months, which leaves the third month's sale
                // out. Only company 1 and bank 1 are chosen, which leaves the sale on bank 2 out.
                var filtros = new FiltrosLivroCaixaDigitalProdutorRural { CodClientes = 1, NomeClientes = "PEDRO PRODUTOR", DataInicial = new DateTime(2026, 1, 1), DataFinal = new DateTime(2026, 2, 28),
                    ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                filtros.CodEmpresas.Add(1);
                filtros.Empresas.Add("FAZENDA BOA VISTA");
                filtros.CodBancos.Add(1);
                filtros.Bancos.Add("CONTA RURAL");
                // The report is produced as bytes in the WORD print mode and decoded as UTF-8. The
                // assertions read it as HTML table text.
                relatorio = Encoding.UTF8.GetString(new RelatorioLCDPR(null, db).GerarBytes(filtros));
            }

            Assert.Contains("PEDRO PRODUTOR", relatorio);
            // The company is the property; its participant shares it.
            Assert.Matches(@"<td>1</td><td>FAZENDA BOA VISTA</td><td>12345678000190</td>.*<td>CRUZ ALTA</td><td>RS</td><td></td><td>60[,.]?0*</td>", Linha(relatorio, "12345678000190"));
            // The participant's raw CPF digits come out with dots and a dash, next to its 40
            // percent share of the property.
            Assert.Matches(@"<td>1</td><td>529\.982\.247-25</td><td>JOAO CONDOMINO</td><td>40[,.]?0*</td>", Linha(relatorio, "JOAO CONDOMINO"));

            // The sale settles a title of an invoice (type 1); the energy bill takes the type of the
            // statement setting of its bank, account and history; the workshop has none.
            Assert.Matches(@"<td>NF-881</td><td>1</td><td>Nota fiscal</td><td>VENDA SOJA</td><td>11\.222\.333/0001-81</td><td>1</td><td>1000[,.]?0*</td><td>0</td><td>1000[,.]?0*</td>", Linha(relatorio, "NF-881"));
            Assert.Matches(@"<td>EN-01</td><td>2</td><td>Fatura</td><td>ENERGIA RURAL</td><td></td><td>2</td><td>0</td><td>300[,.]?0*</td><td>700[,.]?0*</td>", Linha(relatorio, "EN-01"));
            Assert.Matches(@"<td>OF-07</td><td></td><td></td><td>OFICINA TRATOR</td><td></td><td>2</td><td>0</td><td>200[,.]?0*</td><td>500[,.]?0*</td>", Linha(relatorio, "OF-07"));
            // Not in the book: an account left out of it, a bank not chosen, a date after the period.
            Assert.Null(Linha(relatorio, "PS-01"));
            Assert.Null(Linha(relatorio, "CX-01"));
            Assert.Null(Linha(relatorio, "NF-990"));

            // The monthly summary sums per month and carries the balance over. In the first month
            // 1000 in and 300 out end at 700. The second month has no income and 200 out, so it
            // ends at 500, which starts from the first month's 700.
            Assert.Matches(@"<td>01/2026</td><td>1000[,.]?0*</td><td>300[,.]?0*</td><td>700[,.]?0*</td>", Linha(relatorio, "<td>01/2026</td>"));
            Assert.Matches(@"<td>02/2026</td><td>0</td><td>200[,.]?0*</td><td>500[,.]?0*</td>", Linha(relatorio, "<td>02/2026</td>"));
        }
    }
}
