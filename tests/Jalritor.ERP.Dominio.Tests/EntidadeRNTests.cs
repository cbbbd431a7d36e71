/*
 * Tests EntidadeRN's validation flow and Auditoria's entries on a ContextoSemServidor context,
 * which has no server behind it. For that reason every assertion reads the Added TAB_Auditoria
 * entries from the change tracker rather than saved rows. Moeda stores the kind and context, then
 * calls the base Validar, which runs the override for that kind. That base call throws one
 * RegraDeNegocioException that carries every RegraInvalida collected, and only when nothing is
 * thrown does Moeda write its audit entry.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAuditoria;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    public class EntidadeRNTests
    {
        /// <summary>
        /// An entity written the way the model's entities are: Validar stores the kind and the
        /// context, runs the base Validar and then writes its audit entry.
        /// </summary>
        private class Moeda : EntidadeRN
        {
            public int Cod { get; set; }
            public string Descricao { get; set; }
            public string Simbolo { get; set; }

            public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
            {
                _tipoDeValidacao = tipoDeValidacao;
                _db = db;

                // If the base Validar throws, the audit line below is never reached, which is why
                // a failed validation leaves no audit entry behind.
                Validar();

                // auditoriaAcao is set by the base class from the kind: AoIncluir gives "Incluiu"
                // and AoExcluir gives "Excluiu". Any action other than Excluiu is worded "Gravou"
                // in the text.
                new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Moeda. [{1}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod), "Moedas", Cod.ToString());
            }

            protected override void ValidarAoIncluir()
            {
                if (string.IsNullOrEmpty(Descricao))
                    _inconformidades.Add(new RegraInvalida("Descrição não informada.", "Descricao"));
                if (string.IsNullOrEmpty(Simbolo))
                    _inconformidades.Add(new RegraInvalida("Símbolo não informado.", "Simbolo"));
            }

            protected override void ValidarAoExcluir()
            {
                // Cod 1 is the only currency this rule protects; any other code can be deleted.
                if (Cod == 1)
                    _inconformidades.Add(new RegraInvalida("A moeda padrão não pode ser excluída."));
            }
        }

        [Fact]
        public void RegrasQuebradasSaoReportadasJuntasENadaEAuditado()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                // Both the description and the symbol are missing, so both insert rules fail in
                // the same call.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new Moeda { Cod = 5 }.Validar(TipoDeValidacao.AoIncluir, db));

                // The messages are joined with "<br/>" in the order the rules added them.
                Assert.Equal("Descrição não informada.<br/>Símbolo não informado.", erro.Message);
                Assert.Empty(db.ChangeTracker.Entries<TAB_Auditoria>());
            }
        }

        [Fact]
        public void CadaTipoDeValidacaoRodaSuaRegraEAuditaComSuaAcao()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                new Moeda { Cod = 5, Descricao = "Dólar", Simbolo = "US$" }.Validar(TipoDeValidacao.AoIncluir, db);
                // A delete with no description passes, because on AoExcluir only ValidarAoExcluir
                // runs and the insert rules are skipped.
                new Moeda { Cod = 5 }.Validar(TipoDeValidacao.AoExcluir, db);
                // This delete is blocked, so it adds no third audit entry.
                Assert.Throws<RegraDeNegocioException>(() => new Moeda { Cod = 1 }.Validar(TipoDeValidacao.AoExcluir, db));

                var auditoria = db.ChangeTracker.Entries<TAB_Auditoria>().Select(e => e.Entity).ToList();
                Assert.All(db.ChangeTracker.Entries<TAB_Auditoria>(), e => Assert.Equal(EntityState.Added, e.State));
                // The entries keep the order of the calls: the insert first, then the delete.
                Assert.Equal(new[] { "Incluiu", "Excluiu" }, auditoria.Select(a => a.Acao));
                Assert.Equal(new[] { "Gravou Moeda. [5]", "Excluiu Moeda. [5]" }, auditoria.Select(a => a.Texto));
                Assert.All(auditoria, a => Assert.Equal("Moedas", a.Objeto));
                Assert.All(auditoria, a => Assert.Equal("5", a.Chave));
            }
        }

        [Fact]
        public void AuditoriaCortaOsTextosNoTamanhoDasColunas()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                // Every value is longer than its column, so the audit entry has to cut each one
                // down.
                new Auditoria(db).Gravar(Auditoria.Acao.ExclusaoImportacaoRetornoPagamento, new string('x', 2500), "Arquivo", "1234567890123456789012345678901234");

                var registro = db.ChangeTracker.Entries<TAB_Auditoria>().Single().Entity;
                // The cut lengths match the TAB_Auditoria columns: 15 characters for Acao, 2000
                // for Texto and 30 for Chave. GetValidationErrors being empty shows EF's length
                // checks accept the entry as it stands.
                Assert.Equal("ExclusaoImporta", registro.Acao);
                Assert.Equal(2000, registro.Texto.Length);
                Assert.Equal(30, registro.Chave.Length);
                Assert.Empty(db.GetValidationErrors());
            }
        }
    

        [Fact]
        public void AlteracaoAuditaSoOsCamposQueMudaram()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                var gravada = new Moeda { Cod = 7, Descricao = "Dólar", Simbolo = "US$" };
                var nova = new Moeda { Cod = 7, Descricao = "Dólar americano", Simbolo = "US$" };

                // Comparing an object with itself finds no change and writes nothing, so the
                // Single below proves that only the second call added an entry.
                new Auditoria(db).Gravar(gravada, gravada, db, "Moedas");
                new Auditoria(db).Gravar(gravada, nova, db, "Moedas");

                var registro = db.ChangeTracker.Entries<TAB_Auditoria>().Single().Entity;
                Assert.Equal("Alterou", registro.Acao);
                Assert.Equal("7", registro.Chave);
                // The text lists only the property whose value differs, as old -> new; Simbolo is
                // the same in both objects and is left out.
                Assert.Equal("Alterou Moedas. [7] Descricao: Dólar -> Dólar americano", registro.Texto);
            }
        }
    }
}
