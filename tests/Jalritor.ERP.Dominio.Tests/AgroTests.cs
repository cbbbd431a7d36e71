using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Rules of the grain and fleet areas on the context over the SQL Server stand-in: an impurity
    /// discount table saved once and refused as a duplicate, a route's stops reordered, and a seed
    /// sale quantity checked against whole packages.
    /// </summary>
    public class AgroTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public AgroTests(SqlServerStub servidor)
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
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_DescontosImpurezas') IS NULL CREATE TABLE TAB_DescontosImpurezas (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(200) NULL, TipoImpureza tinyint NOT NULL, CodCulturasTipos int NOT NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('frota.TAB_Rotas_Pontos') IS NULL CREATE TABLE frota.TAB_Rotas_Pontos (Cod int IDENTITY(1,1) PRIMARY KEY, Latitude numeric(18,4) NULL, Longitude numeric(18,4) NULL, CodRotas int NOT NULL, CodCidades int NULL, Sequencia int NULL)");
                CriarTabelas(db, "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_Embalagens");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script),
        /// leaving out the keys between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                Assert.True(criar.Success, tabela);
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void DescontoImpurezaGravadoUmaVezERecusadoComoRepetido()
        {
            var mv = new MV_DescontoImpureza { Descricao = "Soja padrão", TipoImpureza = TipoImpureza.Ardido, CodCulturasTipos = 3 };
            int cod;
            using (var db = Abrir())
                cod = new GravarDescontoImpureza(db).Gravar(mv).Cod;

            Assert.NotEqual(0, cod);
            using (var db = Abrir())
            {
                Assert.Equal(TipoImpureza.Ardido, db.TAB_DescontosImpurezas.Single(d => d.Cod == cod).TipoImpureza);
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarDescontoImpureza(db).Gravar(new MV_DescontoImpureza { Descricao = "Soja padrão", TipoImpureza = TipoImpureza.Ardido, CodCulturasTipos = 3 }));
                Assert.Contains("já cadastrada", erro.Message);
            }
        }

        [Fact]
        public void PontoMovidoParaOInicioEmpurraOsOutrosDaRota()
        {
            int[] cods;
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("DELETE FROM frota.TAB_Rotas_Pontos WHERE CodRotas = 9");
                for (int seq = 1; seq <= 3; seq++)
                    db.Database.ExecuteSqlCommand("INSERT INTO frota.TAB_Rotas_Pontos (CodRotas, CodCidades, Sequencia) VALUES (9, @p0, @p1)", 100 + seq, seq);
                cods = db.frota_TAB_Rotas_Pontos.Where(p => p.CodRotas == 9).OrderBy(p => p.Sequencia).Select(p => p.Cod).ToArray();
            }

            using (var db = Abrir())
                new ReordenarRotasPontos(db).Reordenar(cods[2], cods[0], 9);

            using (var db = Abrir())
            {
                var ordem = db.frota_TAB_Rotas_Pontos.Where(p => p.CodRotas == 9).OrderBy(p => p.Sequencia).Select(p => p.CodCidades).ToArray();
                Assert.Equal(new int?[] { 103, 101, 102 }, ordem);
            }
        }
    
        [Fact]
        public void SementeVendidaForaDeEmbalagemFechadaEhIncompativel()
        {
            int codProduto, codEmbalagem;
            using (var db = Abrir())
            {
                var grupo = new TAB_ProdutosGrupos { Descricao = "SEMENTES", BloquearVendasQuantidadesDiferentesEmbalagem = true, Classificacao = 2, UtilizaControleDeEmbalagens = true };
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                var embalagem = new TAB_Embalagens { Descricao = "SACO 2,5", Tipo = 1, Quantidade = 2.5m };
                db.Set<TAB_Embalagens>().Add(embalagem);
                db.SaveChanges();
                var produto = new TAB_Produtos { Descricao = "SOJA SEMENTE", CodProdutosGrupos = grupo.Cod };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codProduto = produto.Cod;
                codEmbalagem = embalagem.Cod;
            }

            using (var db = Abrir())
            {
                var regra = new Embalagens(db);
                Assert.True(regra.ValidarQuantidadePorIncompativelEmbalagem(codProduto, codEmbalagem, 61m));
                Assert.False(regra.ValidarQuantidadePorIncompativelEmbalagem(codProduto, codEmbalagem, 75m));
            }
        }
    }
}
