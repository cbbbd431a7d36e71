/*
 * Stores card statements with GravarConciliadorasCartoesExtratos in a SQL Server database named
 * ERPIntegracoes, which the constructor creates on the class fixture's server together with the
 * two tables it needs. One test builds a fixed-width settlement file in memory with ArquivoGetnet
 * and LinhaGetnet, stores it twice, and checks that the resent line changed the existing row
 * rather than adding a second one. The other test stores two installments directly and then feeds
 * acquirer payments to AjustaTransacoesStone. Each phase opens its own context through Abrir, so
 * every assertion reads what was saved, not objects still tracked by the context that wrote them.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using SqlServer.Tests;
using Xunit;
using ConciliadoraCartao = Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The integrations on the context over the SQL Server stand-in: card conciliators' statements
    /// stored from a settlement file and completed by the acquirer's payments.
    /// </summary>
    public class IntegracoesTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// The creation command and Abrir both use this name. One fixture instance serves the whole
        /// class, so rows left by earlier tests stay in this database.
        /// </summary>
        private const string Banco = "ERPIntegracoes";
        private readonly SqlServerStub _servidor;

        public IntegracoesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // xUnit creates a new instance of the test class for every test, so this
                // constructor runs once per test. The IF NOT EXISTS guard leaves the database
                // alone on the second and later runs.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = '" + Banco + "') CREATE DATABASE " + Banco, master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Only these two entity sets get tables. CriarTabela skips a table that already
                // exists, so running it again on each construction is harmless.
                foreach (var tabela in new[] { typeof(TAB_ConciliadorasCartoesExtratos), typeof(Jalritor.ERP.Dominio.Repositorio.ModelAuditoria.TAB_Auditoria) })
                    CriarTabela(db, tabela);
            }
        }

        /// <summary>
        /// Each call returns a new context bound to ERPIntegracoes, and every caller disposes it
        /// with using.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString(Banco));

        /// <summary>
        /// A Getnet detail line: fee and net as ten digits and two decimals, installments, payment
        /// date as ddMMyyyy, the transaction id and the credit sign at their columns.
        /// </summary>
        private static string LinhaGetnet(string taxa, string parcelas, string liquido, string data, string id)
        {
            // The line starts as 180 spaces so each field lands at an absolute column. The '2' in
            // column 0 is the record type; the header, batch and trailer lines in ArquivoGetnet
            // start with '0', '1' and '9' instead.
            var linha = new StringBuilder(new string(' ', 180));
            linha[0] = '2';
            // Remove followed by an Insert of the same width keeps the line at 180 characters. A
            // value longer or shorter than its slot (12, 4, 12, 8, 6) would shift every later
            // column, so callers must pass exactly that many characters.
            linha.Remove(94, 12).Insert(94, taxa);
            linha.Remove(106, 4).Insert(106, parcelas);
            linha.Remove(110, 12).Insert(110, liquido);
            linha.Remove(122, 8).Insert(122, data);
            linha.Remove(134, 6).Insert(134, id);
            // This is set by index after the inserts, so it stays at column 171 only while the
            // widths above are respected.
            linha[171] = '+';
            return linha.ToString();
        }

        private static Stream ArquivoGetnet(params string[] detalhes)
        {
            // The header is 80 characters wide, while the batch and detail lines are 180, and
            // "GETNET" occupies columns 60 to 65.
            var cabecalho = new StringBuilder(new string(' ', 80));
            cabecalho[0] = '0';
            cabecalho.Remove(60, 6).Insert(60, "GETNET");
            var lote = new StringBuilder(new string(' ', 180));
            lote[0] = '1';
            lote.Remove(168, 2).Insert(168, "PG");
            var linhas = new List<string> { cabecalho.ToString(), lote.ToString() };
            linhas.AddRange(detalhes);
            linhas.Add("9");
            // The lines are joined with CRLF, and the trailer "9" has no line break after it. A
            // MemoryStream built over a byte array starts at position 0, so the stream is ready to
            // read.
            return new MemoryStream(Encoding.ASCII.GetBytes(string.Join("\r\n", linhas)));
        }

        [Fact]
        public void ArquivoGetnetGravaOExtratoEReenviadoAtualizaOMesmoRegistro()
        {
            // The fee is 2.50, the installment field is 0301, the net is 97.50, the payment date
            // is 15/03/2024 and the transaction is A1B2C3, each at its slot's exact width.
            string linha = LinhaGetnet("000000000250", "0301", "000000009750", "15032024", "A1B2C3");
            using (var db = Abrir())
            {
                var lidos = new GravarConciliadorasCartoesExtratos(db, ConciliadoraCartao.Getnet).GravarExtratoArquivo(ArquivoGetnet(linha));
                // One detail line gives one statement; the header, batch and trailer lines yield
                // none.
                Assert.Single(lidos);
            }
            using (var db = Abrir())
                new GravarConciliadorasCartoesExtratos(db, ConciliadoraCartao.Getnet).GravarExtratoArquivo(ArquivoGetnet(LinhaGetnet("000000000300", "0301", "000000009700", "15032024", "A1B2C3")));

            using (var db = Abrir())
            {
                var extrato = db.TAB_ConciliadorasCartoesExtratos.Where(x => x.IDTransacaoCartao == "A1B2C3").ToList();
                // Only one row exists for A1B2C3, and it holds the resent values: net 97.00 plus
                // fee 3.00 gives the gross of 100, and the field 0301 gives installment 1 of 3.
                Assert.Single(extrato);
                Assert.Equal(ConciliadoraCartao.Getnet, extrato[0].ConciliadoraCartao);
                Assert.Equal(100m, extrato[0].ValorBruto);
                Assert.Equal(97m, extrato[0].ValorLiquido);
                Assert.Equal(3m, extrato[0].ValorTaxa);
                Assert.Equal((byte)1, extrato[0].Parcela);
                Assert.Equal((byte)3, extrato[0].TotalParcelas);
                Assert.Equal(new DateTime(2024, 3, 15), extrato[0].DataPagamento);
            }
        }

        [Fact]
        public void PagamentoStoneCompletaSoOExtratoPendenteDoMesmoNSUEParcela()
        {
            using (var db = Abrir())
            {
                var gravar = new GravarConciliadorasCartoesExtratos(db, ConciliadoraCartao.Stone);
                // Both installments share IDTransacaoCartao and NSUCartao and differ only in
                // Parcela. Neither one has a payment date yet.
                foreach (byte parcela in new byte[] { 1, 2 })
                    gravar.GravarExtrato(new Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.ConciliadorasCartoesExtratos
                    {
                        TipoOperacao = Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados.TipoOperacao.Credito,
                        IDTransacaoCartao = "STN-77", NSUCartao = "NSU77", Parcela = parcela, TotalParcelas = 2,
                        ValorBruto = 50m, ValorLiquido = 48m, DataVenda = new DateTime(2024, 4, 1)
                    });
            }

            ConciliacaoExtratoRetorno completas;
            using (var db = Abrir())
            {
                // The first payment matches NSU77 installment 2. The second carries an NSU that
                // has no stored statement, so it must produce no return.
                var pagamentos = new List<PagamentoStone>
                {
                    new PagamentoStone { NSUPagamento = "NSU77", NumeroParcela = 2, ValorBruto = 50m, ValorLiquido = 47.5m, DataPagamento = new DateTime(2024, 6, 1), Banco = "341", Agencia = "1234", Conta = "99887" },
                    new PagamentoStone { NSUPagamento = "OUTRO", NumeroParcela = 1, ValorBruto = 10m, ValorLiquido = 9m, DataPagamento = new DateTime(2024, 6, 1) }
                };
                new GravarConciliadorasCartoesExtratos(db, ConciliadoraCartao.Stone).AjustaTransacoesStone(pagamentos, out completas);
            }

            var completa = Assert.Single(completas.TransacoesRetornos);
            // The fee of 2.5 is the payment's gross of 50 less its net of 47.5, and the bank data
            // is taken from the payment.
            Assert.Equal(2.5m, completa.ValorTaxa);
            Assert.Equal("341", completa.Banco);
            using (var db = Abrir())
            {
                var parcelas = db.TAB_ConciliadorasCartoesExtratos.Where(x => x.NSUCartao == "NSU77").OrderBy(x => x.Parcela).ToList();
                Assert.Equal(2, parcelas.Count);
                // Installment 1 shares the NSU but not the installment number, so its payment date
                // stays null.
                Assert.Null(parcelas[0].DataPagamento);
                Assert.Equal(new DateTime(2024, 6, 1), parcelas[1].DataPagamento);
                Assert.Equal(47.5m, parcelas[1].ValorLiquido);
                // The return refers to the updated row through that row's Cod.
                Assert.Equal(parcelas[1].Cod, completa.ConciliadorasCartoesExtratos);
            }
        }

        /// <summary>
        /// Creates the entity's table from the model's store metadata, leaving out the keys between
        /// tables.
        /// </summary>
        private static void CriarTabela(DataBaseEntities db, Type entidade)
        {
            // Store-space (SSpace) metadata describes tables and columns as the database sees
            // them, which is exactly what the CREATE TABLE statement needs.
            var metadados = ((IObjectContextAdapter)db).ObjectContext.MetadataWorkspace;
            // A set matches when its element type name or its table name equals the CLR type's
            // name. Single throws when no set matches or when several do.
            var conjunto = metadados.GetItems<EntityContainer>(DataSpace.SSpace).Single().BaseEntitySets.OfType<EntitySet>()
                .Single(s => s.ElementType.Name == entidade.Name || s.Table == entidade.Name);
            // When the mapping leaves them null, the schema falls back to dbo and the table falls
            // back to the set's name, giving for example [dbo].[TAB_ConciliadorasCartoesExtratos].
            string tabela = "[" + (conjunto.Schema ?? "dbo") + "].[" + (conjunto.Table ?? conjunto.Name) + "]";
            var chave = conjunto.ElementType.KeyMembers.Select(k => k.Name).ToList();

            var colunas = conjunto.ElementType.Properties.Select(p =>
            {
                // Take a type such as nvarchar with MaxLength 50: it becomes nvarchar(50). A
                // decimal with no facets becomes decimal(18,2), and one with precision 10 and
                // scale 4 becomes decimal(10,4). Other types, such as int, keep their bare name.
                string tipo = p.TypeName;
                if (tipo.EndsWith("(max)")) { }
                else if (p.MaxLength.HasValue) tipo += "(" + p.MaxLength + ")";
                else if (p.IsMaxLength) tipo += "(max)";
                else if (tipo == "decimal" || tipo == "numeric") tipo += "(" + (p.Precision ?? 18) + "," + (p.Scale ?? 2) + ")";
                // Identity columns get IDENTITY(1,1) so the database generates the keys that the
                // context reads back after an insert.
                string identidade = p.IsStoreGeneratedIdentity ? " IDENTITY(1,1)" : "";
                return "[" + p.Name + "] " + tipo + identidade + (p.Nullable ? " NULL" : " NOT NULL");
            });

            // The OBJECT_ID check skips creation once the table exists, which is the case on every
            // constructor run after the first. Only the primary key is declared.
            db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL CREATE TABLE " + tabela + " (" + string.Join(", ", colunas) +
                ", PRIMARY KEY (" + string.Join(", ", chave.Select(c => "[" + c + "]")) + "))");
        }
    }
}
