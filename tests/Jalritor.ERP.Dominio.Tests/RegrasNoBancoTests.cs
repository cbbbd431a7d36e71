/*
 * Tests business rules against a real ERP database. The constructor makes sure the ERP database
 * and each table the rules touch exist. Each test then seeds rows, runs a rule in one context and
 * reads the outcome back in a fresh one, so the checks see what reached the database and not
 * entities still tracked in memory. Tables are created only when missing and this class deletes no
 * rows. The assertions therefore filter by company, rule or project code rather than counting
 * whole tables.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Previsao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Rules of the note, CRM, document-sending and ICMS areas on the context over the SQL Server
    /// stand-in: the next note number of a series, a project's delivery forecast moved with the
    /// change recorded, a document-sending rule whose refused edit keeps its links, and an NCM
    /// linked twice to an ICMS rule.
    /// </summary>
    public class RegrasNoBancoTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public RegrasNoBancoTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // The parameterless connection string is used here because the ERP database may not
            // exist yet. The CREATE DATABASE must run before any ERP context is opened.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The IF NOT EXISTS guard matters because xUnit builds a new class instance for
                // every test, so this constructor runs once per test.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Each CREATE TABLE is guarded by OBJECT_ID, so later constructions leave the
                // existing table and its rows as they are.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_NaturezaOperacao') IS NULL CREATE TABLE TAB_NaturezaOperacao (Cod int PRIMARY KEY, Serie varchar(3) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ConfiguradorNumeracoes') IS NULL CREATE TABLE TAB_ConfiguradorNumeracoes (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NULL, Numero bigint NULL, Modelo varchar(5) NULL, Serie varchar(3) NULL)");
                // Creating crm.TAB_Projetos requires the crm schema to exist already in ERP; the
                // statement does not create it.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('crm.TAB_Projetos') IS NULL CREATE TABLE crm.TAB_Projetos (Cod int IDENTITY(1,1) PRIMARY KEY, CodClientes int NOT NULL, CodAtividadesGrupos int NOT NULL, CodProjetosTipos int NOT NULL, CodProjetosStatus int NOT NULL, HorasPrevista int NULL, Descricao varchar(100) NULL, CodUsuariosResponsavel int NOT NULL, CodContatosPatrocinador int NULL, CodContatosResponsavelTecnico int NULL, DataCriacao datetime NOT NULL, DataFinalizacao datetime NULL, DataPrevisaoEntrega datetime NULL, Texto varchar(max) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('crm.TAB_ProjetosAlteracoesPrevisao') IS NULL CREATE TABLE crm.TAB_ProjetosAlteracoesPrevisao (Cod int IDENTITY(1,1) PRIMARY KEY, CodProjetos int NOT NULL, CodUsuarios int NOT NULL, DataAlteracao datetime NOT NULL, NovaDataPrevisao datetime NOT NULL, AntigaDataPrevisao datetime NULL, Motivo varchar(500) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentos') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentos (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao nvarchar(max) NULL, Ativo bit NULL, EnviarEmail bit NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentosEmpresas') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentosEmpresas (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NULL, CodRegrasEnvioDocumentos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentosNaturezas') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentosNaturezas (Cod int IDENTITY(1,1) PRIMARY KEY, CodNaturezaOperacao int NULL, CodRegrasEnvioDocumentos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentosClientes') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentosClientes (Cod int IDENTITY(1,1) PRIMARY KEY, CodClientes int NULL, CodRegrasEnvioDocumentos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentosProdutos') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentosProdutos (Cod int IDENTITY(1,1) PRIMARY KEY, CodProdutos int NULL, CodRegrasEnvioDocumentos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasEnvioDocumentosProdutosGrupos') IS NULL CREATE TABLE TAB_RegrasEnvioDocumentosProdutosGrupos (Cod int IDENTITY(1,1) PRIMARY KEY, CodProdutosGrupos int NULL, CodRegrasEnvioDocumentos int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RegrasICMSNCM') IS NULL CREATE TABLE TAB_RegrasICMSNCM (Cod int IDENTITY(1,1) PRIMARY KEY, NCM nvarchar(max) NULL, CEST nvarchar(max) NULL, CodRegrasICMS int NULL)");
            }
        }

        /// <summary>
        /// Each call returns a new context on the ERP database. The caller owns it and must dispose
        /// it.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void NumeroDaNotaSegueOUltimoUsadoDaSerie()
        {
            // Nature 10 has a NULL series. The test expects the helper to answer with series "01"
            // in that case.
            using (var db = Abrir())
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NaturezaOperacao (Cod, Serie) VALUES (10, NULL)");

            // db1 and db2 are disposed by hand instead of in using blocks because
            // AtualizaNumeroNota takes the context by ref, and a using variable is read-only and
            // cannot be passed by ref.
            var db1 = Abrir();
            // Company 7 has no numbering row yet, so the first number expected for company 7 and
            // nature 10 is 1.
            var primeiro = NumeroNotaHelper.RetornaNumero(db1, 7, 10);
            Assert.Equal(1, primeiro.Numero);
            Assert.Equal("01", primeiro.Serie);
            // Both the update and SaveChanges are needed for the next context to see number 1 as
            // used; otherwise it would be offered 1 again.
            NumeroNotaHelper.AtualizaNumeroNota(ref db1, primeiro);
            db1.SaveChanges();
            db1.Dispose();

            // A separate context reads only what db1 saved: 1 already used gives 2.
            var db2 = Abrir();
            var segundo = NumeroNotaHelper.RetornaNumero(db2, 7, 10);
            Assert.Equal(2, segundo.Numero);
            NumeroNotaHelper.AtualizaNumeroNota(ref db2, segundo);
            db2.SaveChanges();
            db2.Dispose();

            using (var db = Abrir())
            {
                // After 1 and 2 are recorded the next number is 3. Company 7 still has exactly one
                // numbering row, so each update advances that row instead of adding one per note.
                Assert.Equal(3, NumeroNotaHelper.RetornaNumero(db, 7, 10).Numero);
                Assert.Equal(1, db.TAB_ConfiguradorNumeracoes.Count(c => c.CodEmpresas == 7));
            }
        }

        [Fact]
        public void NovaPrevisaoDoProjetoFicaRegistradaComSeuMotivo()
        {
            int codProjeto;
            // The project is saved in its own context so its identity Cod is known before the
            // forecast rule runs.
            using (var db = Abrir())
            {
                var projeto = new crm_TAB_Projetos { CodClientes = 1, CodAtividadesGrupos = 1, CodProjetosTipos = 1, CodProjetosStatus = 1, CodUsuariosResponsavel = 3, Descricao = "Implantação", DataCriacao = new DateTime(2024, 1, 10), DataPrevisaoEntrega = new DateTime(2024, 6, 30) };
                db.crm_TAB_Projetos.Add(projeto);
                db.SaveChanges();
                codProjeto = projeto.Cod;
            }

            using (var db = Abrir())
            {
                // This change leaves Motivo unset. The rule must refuse it with a
                // RegraDeNegocioException whose message names the field.
                var semMotivo = new AlteracaoPrevisao { CodProjetos = codProjeto, CodUsuarios = 3, AntigaDataPrevisao = new DateTime(2024, 6, 30), NovaDataPrevisao = new DateTime(2024, 7, 31) };
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarAlteracaoPrevisao(db).Gravar(semMotivo));
                Assert.Contains("Motivo", erro.Message);
            }

            using (var db = Abrir())
            {
                // The valid change moves the forecast from 30 June to 15 August 2024. Gravar is
                // expected both to update the project and to add one history row.
                var alteracao = new AlteracaoPrevisao { CodProjetos = codProjeto, CodUsuarios = 3, Motivo = "Cliente pediu mais uma etapa", AntigaDataPrevisao = new DateTime(2024, 6, 30), NovaDataPrevisao = new DateTime(2024, 8, 15) };
                new GravarAlteracaoPrevisao(db).Gravar(alteracao);
            }

            using (var db = Abrir())
            {
                Assert.Equal(new DateTime(2024, 8, 15), db.crm_TAB_Projetos.Single(p => p.Cod == codProjeto).DataPrevisaoEntrega);
                // Single here also proves that the refused attempt above left no history row for
                // this project.
                var registro = db.crm_TAB_ProjetosAlteracoesPrevisao.Single(a => a.CodProjetos == codProjeto);
                Assert.Equal("Cliente pediu mais uma etapa", registro.Motivo);
                // The old date stored is the one passed in AntigaDataPrevisao.
                Assert.Equal(new DateTime(2024, 6, 30), registro.AntigaDataPrevisao);
            }
        }

        [Fact]
        public void EdicaoRecusadaDaRegraDeEnvioDeDocumentosMantemSeusVinculos()
        {
            int codRegra;
            using (var db = Abrir())
            {
                var regra = new MV_RegrasEnvioDocumentos { Descricao = "Notas de venda", Ativo = true };
                regra.EmpresasRegrasEnvioDocumentos.Add(new MV_EmpresasRegrasEnvioDocumentos { CodEmpresas = 7 });
                regra.NaturezasRegrasEnvioDocumentos.Add(new MV_NaturezasOperacaoRegrasEnvioDocumentos { CodNaturezaOperacao = 10 });
                // The saved rule has one company link (7) and one nature link (10). Its Cod comes
                // from the object Gravar returns.
                codRegra = new GravarRegrasEnvioDocumentos(db).Gravar(regra, true).Cod;
            }

            // Without a product, group or operation nature the edit is refused.
            using (var db = Abrir())
            {
                // This uses the same Cod with Edit set. It keeps company 7 but drops the nature
                // link.
                var semCriterio = new MV_RegrasEnvioDocumentos { Cod = codRegra, Edit = true, Descricao = "Notas de venda", Ativo = true };
                semCriterio.EmpresasRegrasEnvioDocumentos.Add(new MV_EmpresasRegrasEnvioDocumentos { CodEmpresas = 7 });
                Assert.Throws<RegraDeNegocioException>(() => new GravarRegrasEnvioDocumentos(db).Gravar(semCriterio, true));
            }

            using (var db = Abrir())
            {
                // Single with the original values shows the refused edit neither deleted nor
                // replaced the company or nature link.
                Assert.Equal(7, db.TAB_RegrasEnvioDocumentosEmpresas.Single(e => e.CodRegrasEnvioDocumentos == codRegra).CodEmpresas);
                Assert.Equal(10, db.TAB_RegrasEnvioDocumentosNaturezas.Single(n => n.CodRegrasEnvioDocumentos == codRegra).CodNaturezaOperacao);
            }
        }

        [Fact]
        public void NCMJaVinculadoARegraDeICMSERecusado()
        {
            using (var db = Abrir())
            {
                // The first link of NCM 31052000 to ICMS rule 7 is accepted.
                new GravarRegrasICMSNCMCEST(db).Gravar(new MV_NCMCESTRegrasICMS { CodRegrasICMS = 7, NCM = "31052000" }, true);

                // The identical second link is made in the same context and must be refused with
                // the duplicate message.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarRegrasICMSNCMCEST(db).Gravar(new MV_NCMCESTRegrasICMS { CodRegrasICMS = 7, NCM = "31052000" }, true));
                Assert.Contains("NCM já foi vinculado com esta regra de ICMS.", erro.Message);
                // A count of 1 for rule 7 shows that the refused call added no row.
                Assert.Equal(1, db.TAB_RegrasICMSNCM.Count(n => n.CodRegrasICMS == 7));
            }
        }
    }
}
