/*
 * Exercises customer saving through GravarCliente, GravarEmail, IndicarAlteracao,
 * GravarClienteECommerce and the CSV importers, against the ERP database on the SqlServerStub
 * fixture's server. Before each test the constructor makes sure the database exists, cuts the
 * needed tables' CREATE statements out of the Entity Framework model script and runs them, and
 * seeds one configuration row with duplicate documents and mandatory phones both turned off. Tests
 * that switch either flag set it back in finally, because the database and that row are shared by
 * every test in the class. Importer tests first call ContextoDoImportador, which points the
 * importer's own connections at the same server, and later undo it by calling the action it
 * returns.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.SessionState;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The customer rules on the context over the SQL Server stand-in: a customer saved with its
    /// phone, e-mail and PAF evidence, the rules that refuse a save, an edit that writes only the
    /// changed fields, the importer's own codes and a customer written from an e-commerce order;
    /// and the importer's stock sheet.
    /// </summary>
    public class ClientesTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public ClientesTests(SqlServerStub servidor)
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
                // A name without a schema is taken as dbo. The two paf tables hold the PAF
                // evidence and the attribute list that evidence hashes.
                CriarTabelas(db, "TAB_Clientes", "TAB_Telefones", "TAB_ClientesEmail", "TAB_ClientesLimiteCreditoHistorico", "TAB_ConfiguradorGeral", "TAB_Cidades",
                    "paf.TAB_Evidencia", "paf.TAB_EvidenciaAtributos");
                // The database outlives each test, so the configuration row is added only while
                // the table is still empty.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    // Both flags start off: a repeated document is refused, and a phone is not
                    // required.
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { PermiteCadastrarCNPJIEDuplicados = false, ObrigarClienteTelefone = false });
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Every block opens its own context, so later reads see what reached the server and not
        /// cached entities.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // This is the full CREATE script Entity Framework generates for the whole model. Only
            // the requested tables are cut out of it and run.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // For example, 'paf.TAB_Evidencia' splits into schema paf and table TAB_Evidencia,
                // while 'TAB_Clientes' becomes dbo and TAB_Clientes.
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                // The lazy [\s\S]*? stops at the first ");" after the table's header, so the match
                // holds only that table's CREATE statement.
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // A table missing from the model script fails the test, with the table's name as
                // the message.
                Assert.True(criar.Success, tabela);
                // OBJECT_ID skips a table that an earlier test already created. The trailing
                // semicolon is trimmed so the CREATE stands as the single statement of the IF.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        private static MV_Clientes Novo(string nome, string cpf)
        {
            // With TipoPessoa false the document is stored as CPF, and the first test reads CNPJ
            // back as null. Sexo.Feminino is stored as 1.
            return new MV_Clientes { Descricao = nome, TipoPessoa = false, CpfCnpj = cpf, Cliente = true, Ativo = true, CodCidades = 1, Sexo = Sexo.Feminino };
        }

        private static string Md5(string texto)
        {
            using (var md5 = MD5.Create())
                return string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(texto)).Select(b => b.ToString("x2")));
        }

        [Fact]
        public void ClienteNovoGravadoComTelefoneEmailEEvidenciaPaf()
        {
            using (var db = Abrir())
            {
                // The attribute list is shared by the class's tests, so it is cleared and refilled
                // here: C1 evidence for TAB_Clientes covers Descricao and CPF.
                db.Database.ExecuteSqlCommand("DELETE FROM paf.TAB_EvidenciaAtributos");
                db.Database.ExecuteSqlCommand("INSERT INTO paf.TAB_EvidenciaAtributos (TipoRegistro, Schemas, Tabela, Atributo) VALUES ('C1', 'dbo', 'TAB_Clientes', 'Descricao'), ('C1', 'dbo', 'TAB_Clientes', 'CPF')");
            }

            int cod;
            using (var db = Abrir())
            {
                var mv = Novo("MARIA DA SILVA", "31415926590");
                mv.Email = "maria@exemplo.com.br";
                mv.Telefones = new List<MV_Telefones> { new MV_Telefones { CodTelefonesTipos = 7, Telefone = "(55) 99999-0001" } };
                cod = new GravarCliente(db).Gravar(mv, true).Cod;
            }

            using (var db = Abrir())
            {
                var cliente = db.TAB_Clientes.Single(c => c.Cod == cod);
                Assert.Equal("31415926590", cliente.CPF);
                Assert.Null(cliente.CNPJ);
                Assert.Equal((byte)1, cliente.Sexo);
                Assert.Equal("maria@exemplo.com.br", cliente.Email);
                // Phones are found by CodCadastro together with Tabela, which names the owner's
                // table.
                Assert.Equal("(55) 99999-0001", db.TAB_Telefones.Single(t => t.CodCadastro == cod && t.Tabela == "TAB_Clientes").Descricao);
                // A single address in Email gives exactly one TAB_ClientesEmail row.
                Assert.Single(db.TAB_ClientesEmail.Where(e => e.CodClientes == cod));

                // The key is compared as the text of the customer code.
                string chave = cod.ToString();
                var evidencia = db.paf_TAB_Evidencia.Single(e => e.Tabela == "TAB_Clientes" && e.CodChave == chave);
                Assert.Equal("C1", evidencia.TipoRegistro);
                // The hash covers the listed attributes' values joined with '|', here Descricao
                // then CPF: the MD5 of "MARIA DA SILVA|31415926590".
                Assert.Equal(Md5("MARIA DA SILVA|31415926590"), evidencia.Hash);
            }
        }

        [Fact]
        public void EvidenciaRefeitaAcompanhaORegistroSemDuplicarALinha()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("DELETE FROM paf.TAB_EvidenciaAtributos");
                // Only Descricao is listed this time, so the hash covers one value with no
                // separator.
                db.Database.ExecuteSqlCommand("INSERT INTO paf.TAB_EvidenciaAtributos (TipoRegistro, Schemas, Tabela, Atributo) VALUES ('C1', 'dbo', 'TAB_Clientes', 'Descricao')");
            }

            int cod;
            using (var db = Abrir())
                cod = new GravarCliente(db).Gravar(Novo("JOAO PEREIRA", "27182818205"), true).Cod;

            using (var db = Abrir())
            {
                // The name is changed by raw SQL, outside GravarCliente, and only then is
                // AssinarRegistroPaf asked to sign the row.
                db.Database.ExecuteSqlCommand("UPDATE TAB_Clientes SET Descricao = 'JOAO P. PEREIRA' WHERE Cod = @p0", cod);
                new IndicarAlteracao(db).AssinarRegistroPaf(cod, "TAB_Clientes", true);
            }

            using (var db = Abrir())
            {
                string chave = cod.ToString();
                // Single fails if signing again added a second row, so the existing evidence must
                // now carry the hash of the new name.
                var evidencia = db.paf_TAB_Evidencia.Single(e => e.Tabela == "TAB_Clientes" && e.CodChave == chave);
                Assert.Equal(Md5("JOAO P. PEREIRA"), evidencia.Hash);
            }
        }

        [Fact]
        public void DocumentoDeOutroClienteRecusadoAteAConfiguracaoPermitir()
        {
            using (var db = Abrir())
                new GravarCliente(db).Gravar(Novo("ANA COSTA", "16180339805"), true);

            using (var db = Abrir())
            {
                // While PermiteCadastrarCNPJIEDuplicados is 0, a second customer with the same CPF
                // is refused with "CPF já cadastrado".
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarCliente(db).Gravar(Novo("ANA C. COSTA", "16180339805"), true));
                Assert.Contains("CPF já cadastrado", erro.Message);
                // A CPF that differs from the saved one only in its last digit is refused as well.
                Assert.Throws<RegraDeNegocioException>(() => new GravarCliente(db).Gravar(Novo("CPF ERRADO", "16180339806"), true));
            }

            try
            {
                using (var db = Abrir())
                {
                    // With the flag at 1 the same CPF is accepted, which leaves two customers
                    // holding it.
                    db.Database.ExecuteSqlCommand("UPDATE TAB_ConfiguradorGeral SET PermiteCadastrarCNPJIEDuplicados = 1");
                    new GravarCliente(db).Gravar(Novo("ANA C. COSTA", "16180339805"), true);
                }
                using (var db = Abrir())
                    Assert.Equal(2, db.TAB_Clientes.Count(c => c.CPF == "16180339805"));
            }
            finally
            {
                // The flag is put back in finally, so a failing assertion cannot leave duplicates
                // allowed for the class's other tests.
                using (var db = Abrir())
                    db.Database.ExecuteSqlCommand("UPDATE TAB_ConfiguradorGeral SET PermiteCadastrarCNPJIEDuplicados = 0");
            }
        }

        [Fact]
        public void TelefoneObrigatorioRecusaClienteSemTelefoneSalvoQuandoDispensado()
        {
            try
            {
                using (var db = Abrir())
                {
                    // With ObrigarClienteTelefone at 1, a customer without phones is refused with
                    // a message that mentions telefone.
                    db.Database.ExecuteSqlCommand("UPDATE TAB_ConfiguradorGeral SET ObrigarClienteTelefone = 1");
                    var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarCliente(db).Gravar(Novo("SEM TELEFONE", "14142135651"), true));
                    Assert.Contains("telefone", erro.Message);
                }
                using (var db = Abrir())
                {
                    // The flag is still 1 at this point. Passing
                    // verificarConfiguracaoTelefoneObrigatorio as false skips that check, and the
                    // customer is saved.
                    int cod = new GravarCliente(db).Gravar(Novo("SEM TELEFONE", "14142135651"), true, verificarConfiguracaoTelefoneObrigatorio: false).Cod;
                    Assert.True(db.TAB_Clientes.Any(c => c.Cod == cod));
                }
            }
            finally
            {
                using (var db = Abrir())
                    db.Database.ExecuteSqlCommand("UPDATE TAB_ConfiguradorGeral SET ObrigarClienteTelefone = 0");
            }
        }

        [Fact]
        public void EdicaoGravaSoOsCamposMarcadosComoAlterados()
        {
            int cod;
            using (var db = Abrir())
            {
                // These customers are saved with an empty CPF.
                var mv = Novo("LOJA DO PEDRO", "");
                mv.NomeFantasia = "PEDRAO";
                cod = new GravarCliente(db).Gravar(mv, true).Cod;
            }

            using (var db = Abrir())
            {
                // With Edit set and an existing Cod, the save updates that customer. Descricao is
                // written, but NomeFantasia keeps PEDRAO even though it was changed to OUTRO NOME,
                // because NomeFantasiaModified is false.
                var mv = Novo("LOJA DO PEDRO LTDA", "");
                mv.Cod = cod;
                mv.Edit = true;
                mv.NomeFantasia = "OUTRO NOME";
                mv.NomeFantasiaModified = false;
                new GravarCliente(db).Gravar(mv, true);
            }

            using (var db = Abrir())
            {
                var cliente = db.TAB_Clientes.Single(c => c.Cod == cod);
                Assert.Equal("LOJA DO PEDRO LTDA", cliente.Descricao);
                Assert.Equal("PEDRAO", cliente.NomeFantasia);

                var inexistente = Novo("NINGUEM", "");
                // An edit whose Cod matches no customer is refused, not inserted as a new
                // customer.
                inexistente.Cod = cod + 1000;
                inexistente.Edit = true;
                Assert.Throws<RegraDeNegocioException>(() => new GravarCliente(db).Gravar(inexistente, true));
            }
        }

        [Fact]
        public void EmailsGeraisDoClienteFicamNaSuaListaEOQueDeixaDeSerGeralSai()
        {
            int cod;
            using (var db = Abrir())
            {
                var mv = Novo("CASA AGRICOLA", "");
                // Several addresses share one string separated by ';'. Each gets its own
                // TAB_ClientesEmail row, so the financeiro address can be fetched on its own.
                mv.Email = "compras@casaagricola.com.br;financeiro@casaagricola.com.br";
                cod = new GravarCliente(db).Gravar(mv, true).Cod;
            }

            using (var db = Abrir())
                Assert.Equal("compras@casaagricola.com.br;financeiro@casaagricola.com.br", db.TAB_Clientes.Single(c => c.Cod == cod).Email);

            int codFinanceiro;
            using (var db = Abrir())
                codFinanceiro = db.TAB_ClientesEmail.Single(e => e.CodClientes == cod && e.Email == "financeiro@casaagricola.com.br").Cod;

            using (var db = Abrir())
                new GravarEmail(db).Gravar(new MV_Email { Edit = true, Cod = codFinanceiro, CodClientes = cod, Email = "financeiro@casaagricola.com.br", TipoEmail = TipoEmail.Financeiro }, true);

            using (var db = Abrir())
                Assert.Equal("compras@casaagricola.com.br", db.TAB_Clientes.Single(c => c.Cod == cod).Email);
        }

        [Fact]
        public void GrupoEconomicoCarregadoPeloClienteEPeloClienteDoGrupo()
        {
            int codMembro, codGrupo;
            using (var db = Abrir())
            {
                CriarTabelas(db, "TAB_ClientesGrupoEconomico");
                var membro = new TAB_Clientes { Descricao = "FAZENDA BOA VISTA" };
                var grupo = new TAB_Clientes { Descricao = "GRUPO BOA VISTA" };
                db.TAB_Clientes.AddRange(new[] { membro, grupo });
                // The first SaveChanges gives both customers their identity codes, and the link
                // row needs those codes as its keys.
                db.SaveChanges();
                db.TAB_ClientesGrupoEconomico.Add(new TAB_ClientesGrupoEconomico { CodClientes = membro.Cod, CodClientesGrupoEconomico = grupo.Cod, ValorLimiteCredito = 5000m });
                db.SaveChanges();
                codMembro = membro.Cod; codGrupo = grupo.Cod;
            }

            using (var db = Abrir())
            {
                // The link reads both ways. The member's TAB_ClientesGrupoEconomico points to its
                // group, the group's own collection is empty, and the group reaches the member
                // through TAB_ClientesGrupoEconomico_Grupo.
                Assert.Equal(new[] { codGrupo }, db.TAB_Clientes.Find(codMembro).TAB_ClientesGrupoEconomico.Select(g => g.CodClientesGrupoEconomico));
                Assert.Empty(db.TAB_Clientes.Find(codGrupo).TAB_ClientesGrupoEconomico);
                Assert.Equal(codMembro, db.TAB_Clientes.Find(codGrupo).TAB_ClientesGrupoEconomico_Grupo.Single().TAB_Clientes.Cod);
            }
        }

        [Fact]
        public void NotaCarregaOEnderecoDeEntregaEODeRetirada()
        {
            int codNota, codEntrega, codRetirada;
            using (var db = Abrir())
            {
                CriarTabelas(db, "TAB_ClientesEnderecos", "TAB_Notas");
                var entrega = new TAB_ClientesEnderecos();
                var retirada = new TAB_ClientesEnderecos();
                db.TAB_ClientesEnderecos.AddRange(new[] { entrega, retirada });
                db.SaveChanges();
                // The note carries two address keys: CodClientesEnderecos for delivery and
                // CodClientesEnderecosRetirada for pickup.
                var nota = new TAB_Notas { CodEmpresas = 1, CodClientes = 1, NumeroNota = 3001, DataEmissao = DateTime.Today, Situacao = "N", CodClientesEnderecos = entrega.Cod, CodClientesEnderecosRetirada = retirada.Cod };
                db.TAB_Notas.Add(nota);
                db.SaveChanges();
                codNota = nota.Cod; codEntrega = entrega.Cod; codRetirada = retirada.Cod;
            }

            using (var db = Abrir())
            {
                var nota = db.TAB_Notas.Find(codNota);
                Assert.Equal(codEntrega, nota.TAB_ClientesEnderecos.Cod);
                Assert.Equal(codRetirada, nota.TAB_ClientesEnderecos_Retirada.Cod);
                // Each key loads its own navigation property. The pickup address's TAB_Notas stays
                // empty, so that collection follows only the delivery key.
                Assert.Empty(db.TAB_ClientesEnderecos.Find(codRetirada).TAB_Notas);
            }
        }

        [Fact]
        public void ImportadorDistribuiCodigosComDigitoEmSequencia()
        {
            using (var db = Abrir())
            {
                var gravar = new GravarCliente(db).asImportador(new MV_ParametrosImportador());
                // The next code is read first so it can be compared with the code the first save
                // receives.
                int proximo = gravar.PegaProximoCodigoCliente(true);

                var primeiro = gravar.Gravar(Novo("IMPORTADO UM", ""), false, false, false, false);
                var segundo = gravar.Gravar(Novo("IMPORTADO DOIS", ""), false, false, false, false);

                Assert.Equal(proximo, primeiro.Cod);
                // Dividing by 10 drops the last digit, so consecutive codes step by one before it.
                // If the first were 1234, the second would begin 124.
                Assert.Equal(primeiro.Cod / 10 + 1, segundo.Cod / 10);
                // The importer-mode saves leave no TAB_Clientes entry tracked by this context.
                Assert.False(db.ChangeTracker.Entries<TAB_Clientes>().Any());
            }
        }

        [Fact]
        public void PedidoDoECommerceCadastraOClienteNaCidadeDoComprador()
        {
            int codCidade;
            using (var db = Abrir())
            {
                var cidade = new TAB_Cidades { Descricao = "SANTA MARIA", Estado = "RS" };
                db.TAB_Cidades.Add(cidade);
                db.SaveChanges();
                codCidade = cidade.Cod;
            }

            // Every call builds the same buyer with only the city name changed. The phone field
            // carries two numbers separated by ';'.
            Pedido NovoPedido(string cidade) => new Pedido
            {
                Comprador = new Comprador
                {
                    Nome = "Márcia Souza",
                    TipoPessoa = TipoPessoa.Fisica,
                    CPF = "11144477735",
                    Email = "marcia@exemplo.com.br",
                    EnderecoDefault = new Endereco { Logradouro = "Rua Acampamento", Numero = "100", Bairro = "Centro", Cidade = cidade, Estado = "RS", CEP = "97050000", Telefone = "55999990002;55999990003" }
                }
            };

            using (var db = Abrir())
            {
                // "Santa Maria" is matched to the row stored as "SANTA MARIA", and the accent is
                // removed from the name. The main address is also used for billing, and the two
                // numbers become two TAB_Telefones rows.
                var cliente = new GravarClienteECommerce(db).Gravar(NovoPedido("Santa Maria"), 3);
                Assert.Equal(codCidade, cliente.CodCidades);
                Assert.Equal("Marcia Souza", cliente.Descricao);
                Assert.True(cliente.UtilizarEnderecoPrincipalCobranca);
                Assert.Equal(2, db.TAB_Telefones.Count(t => t.CodCadastro == cliente.Cod && t.Tabela == "TAB_Clientes"));

                // A city name that matches no row refuses the order with "Cidade do cliente não
                // localizada".
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarClienteECommerce(db).Gravar(NovoPedido("Cidade Inexistente"), 3));
                Assert.Contains("Cidade do cliente não localizada", erro.Message);
            }
        }
    
        /// <summary>
        /// A web request with a session (the importer reports its progress there) on a temporary
        /// site folder; the returned action puts the program's configuration and connection back.
        /// The importer opens its own contexts on the connection string named DataBaseEntities and,
        /// for the audit, on the server conn.xml names: both point at the stand-in meanwhile.
        /// </summary>
        private Action ContextoDoImportador()
        {
            // The returned action puts the saved configuration back, and it is called last in the
            // restoring action.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            RequisicaoWeb.AbrirComSessao("clientes", "Importador.aspx");

            var conexoes = ConfigurationManager.ConnectionStrings;
            // ConnectionStrings is read-only once loaded. So every private bool field whose name
            // contains readonly, on the collection's type and all its base types, is set to false,
            // which lets Remove and Add run.
            for (var tipo = conexoes.GetType(); tipo != null; tipo = tipo.BaseType)
                foreach (var campo in tipo.GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(c => c.FieldType == typeof(bool) && c.Name.IndexOf("readonly", StringComparison.OrdinalIgnoreCase) >= 0))
                    campo.SetValue(conexoes, false);
            conexoes.Remove("DataBaseEntities");
            conexoes.Add(new ConnectionStringSettings("DataBaseEntities", _servidor.ConnectionString("ERP"), "System.Data.SqlClient"));
            // Entity Framework reads connection strings through an internal AppConfig default
            // instance. A new instance built from the edited collection is installed, and the
            // previous one is kept for the restore.
            var appConfig = typeof(System.Data.Entity.DbContext).Assembly.GetType("System.Data.Entity.Internal.AppConfig");
            var padrao = appConfig.GetField("_defaultInstance", BindingFlags.Static | BindingFlags.NonPublic);
            object anterior = padrao.GetValue(null);
            padrao.SetValue(null, Activator.CreateInstance(appConfig, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, new object[] { conexoes }, null));

            // Writes the server file that the audit connection reads, naming the fixture's server
            // by address and port and the ERP database.
            var conn = new Jalritor.Util.Conn.Connection { Server = "127.0.0.1," + _servidor.Port, User = "sa", Password = "x" };
            conn.DataBase.Add(new Jalritor.Util.Conn.DataBase { DataBaseName = "ERP" });
            conn.Write();
            // The restoring action deletes the written file, removes the added entry and
            // reinstalls the previous AppConfig. It then clears HttpContext.Current so no later
            // test sees this request, and finally restores the saved configuration.
            return () =>
            {
                File.Delete(conn.CaminhoArquivoConn);
                conexoes.Remove("DataBaseEntities");
                padrao.SetValue(null, anterior);
                HttpContext.Current = null;
                configuracao();
            };
        }

        [Fact]
        public void PlanilhaDeClientesImportadaComTelefonesERecusadaALinhaSemCidade()
        {
            using (var db = Abrir())
            {
                CriarTabelas(db, "TAB_Usuarios", "TAB_ClientesGrupoEconomico");
                // TAB_Auditoria gets its own CREATE statement instead of one cut from the model
                // script. The guard keeps it from being created twice across tests.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }

            // The redirection happens before any row is written, and restaurar runs in finally
            // whatever the assertions do.
            Action restaurar = ContextoDoImportador();
            try
            {
                using (var db = Abrir())
                {
                    var usuario = new TAB_Usuarios();
                    db.Set<TAB_Usuarios>().Add(usuario);
                    db.TAB_Cidades.Add(new TAB_Cidades { Descricao = "IJUI", Estado = "RS", CodCidadeIBGE = 4310207 });
                    db.SaveChanges();
                    // The new user's code is stored under ChaveUsuarioApi, and the sheet's file
                    // name below carries the same code.
                    HttpContext.Current.Items[DataBaseEntities.ChaveUsuarioApi] = usuario.Cod;

                    string pasta = HttpContext.Current.Server.MapPath("~/Arquivos/Temp/");
                    Directory.CreateDirectory(pasta);
                    // The first data row has no city name, but its IBGE column equals IJUI's
                    // CodCidadeIBGE. The second names ATLANTIDA with an IBGE code, and neither
                    // matches any city added here.
                    File.WriteAllLines(Path.Combine(pasta, "Planilha_Clientes_" + usuario.Cod + ".csv"), new[]
                    {
                        "Código;Descrição;Nome Fantasia;CPF/CNPJ;RG;Inscrição Estadual;IM;Nascimento;Endereço;Número;Complemento;Bairro;IBGE;Cidade;CEP;Referência;E-mail;Residenciais;Celulares;Vendedor;Ativo;Cliente;Fornecedor;Transportador;ICMS",
                        "0;SITIO DAS PALMEIRAS;PALMEIRAS;902.718.456-94;;;;;LINHA 5;;;INTERIOR;4310207;;98700-000;;;5533331111;55999991111,55999992222;;;1;0;0;",
                        "0;SEM CIDADE;;;;;;;RUA A;1;;CENTRO;9999999;ATLANTIDA;;;;;;;;1;0;0;"
                    }, Encoding.UTF8);
                }

                string guid = "importacao_clientes";
                // Progress is kept in the session under this key, and RetornaStatusProgresso reads
                // it back.
                new RegrasDeNegocio.ImportadorDados.Clientes().ImportarArquivo(guid, Acao.Importar, HttpContext.Current, Encoding.UTF8);

                var status = ProgressBar.RetornaStatusProgresso(guid, HttpContext.Current);
                // The run ends with the success message even though one row was rejected. The
                // rejection appears only in the log.
                Assert.Equal("Clientes importados com sucesso!", status.Mensagem);
                Assert.Contains("Cidade não encontrada para o cliente SEM CIDADE", status.Log.ToString());
                using (var db = Abrir())
                {
                    // Values are stored cleaned: the CPF loses its dots and dash, the empty number
                    // stays an empty string and the CEP loses its dash. One residential number and
                    // two comma-separated mobile numbers give 3 phone rows.
                    var cliente = db.TAB_Clientes.Single(c => c.CPF == "90271845694");
                    Assert.Equal("SITIO DAS PALMEIRAS", cliente.Descricao);
                    Assert.Equal("", cliente.EnderecoNumero);
                    Assert.Equal("98700000", cliente.CEP);
                    Assert.Equal(3, db.TAB_Telefones.Count(t => t.CodCadastro == cliente.Cod && t.Tabela == "TAB_Clientes"));
                    Assert.False(db.TAB_Clientes.Any(c => c.Descricao == "SEM CIDADE"));
                }
            }
            finally
            {
                restaurar();
            }
        }

        /// <summary>
        /// Each row's roles and ICMS contributor flag follow its own columns (0 is a non-contributor),
        /// and a line without separators is logged while the rows after it are still imported.
        /// </summary>
        [Fact]
        public void PlanilhaDeClientesComPapeisContribuinteELinhaSemSeparador()
        {
            using (var db = Abrir())
            {
                CriarTabelas(db, "TAB_Usuarios", "TAB_ClientesGrupoEconomico");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }

            Action restaurar = ContextoDoImportador();
            try
            {
                using (var db = Abrir())
                {
                    var usuario = new TAB_Usuarios();
                    db.Set<TAB_Usuarios>().Add(usuario);
                    db.TAB_Cidades.Add(new TAB_Cidades { Descricao = "SANTA ROSA", Estado = "RS", CodCidadeIBGE = 4317202 });
                    db.SaveChanges();
                    HttpContext.Current.Items[DataBaseEntities.ChaveUsuarioApi] = usuario.Cod;

                    string pasta = HttpContext.Current.Server.MapPath("~/Arquivos/Temp/");
                    Directory.CreateDirectory(pasta);
                    // The last column gives ContribuinteICMS: 1 for FORNECEDOR SUL and 0 for
                    // CLIENTE NORTE. The line without separators sits between rows, so CLIENTE
                    // LESTE after it shows that reading goes on.
                    File.WriteAllLines(Path.Combine(pasta, "Planilha_Clientes_" + usuario.Cod + ".csv"), new[]
                    {
                        "Código;Descrição;Nome Fantasia;CPF/CNPJ;RG;Inscrição Estadual;IM;Nascimento;Endereço;Número;Complemento;Bairro;IBGE;Cidade;CEP;Referência;E-mail;Residenciais;Celulares;Vendedor;Ativo;Cliente;Fornecedor;Transportador;ICMS",
                        "0;FORNECEDOR SUL;;318.456.027-90;;;;;RUA A;10;;CENTRO;4317202;;98780-000;;;;;;;0;1;1;1",
                        "0;CLIENTE NORTE;;527.301.864-17;;;;;RUA B;20;;CENTRO;4317202;;98780-000;;;;;;;0;0;0;0",
                        "LINHA SEM SEPARADOR",
                        "0;CLIENTE LESTE;;649.120.583-51;;;;;RUA C;30;;CENTRO;4317202;;98780-000;;;;;;;1;0;0;"
                    }, Encoding.UTF8);
                }

                string guid = "importacao_clientes_papeis";
                new RegrasDeNegocio.ImportadorDados.Clientes().ImportarArquivo(guid, Acao.Importar, HttpContext.Current, Encoding.UTF8);

                var status = ProgressBar.RetornaStatusProgresso(guid, HttpContext.Current);
                Assert.Equal("Clientes importados com sucesso!", status.Mensagem);
                Assert.Contains("LINHA SEM SEPARADOR", status.Log.ToString());
                using (var db = Abrir())
                {
                    var fornecedor = db.TAB_Clientes.Single(c => c.CPF == "31845602790");
                    Assert.True(fornecedor.Fornecedor);
                    Assert.Equal((byte)1, fornecedor.ContribuinteICMS);

                    // CLIENTE NORTE has 0 in its last four columns, yet it reads back with Cliente
                    // true and with Fornecedor and Transportador false.
                    var cliente = db.TAB_Clientes.Single(c => c.CPF == "52730186417");
                    Assert.True(cliente.Cliente);
                    Assert.False(cliente.Fornecedor);
                    Assert.False(cliente.Transportador);
                    Assert.Equal((byte)0, cliente.ContribuinteICMS);

                    Assert.True(db.TAB_Clientes.Any(c => c.CPF == "64912058351"));
                }
            }
            finally
            {
                restaurar();
            }
        }

        /// <summary>
        /// The stock and cost sheet with an empty line between its rows: the empty line is passed
        /// over and the row after it is still read (its unknown company logged).
        /// </summary>
        [Fact]
        public void PlanilhaDeEstoquesComLinhaVazia()
        {
            using (var db = Abrir())
            {
                // TAB_Empresas is created, but no company is added here, so company 9999 is not
                // found.
                CriarTabelas(db, "TAB_Usuarios", "TAB_Empresas");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }

            Action restaurar = ContextoDoImportador();
            try
            {
                using (var db = Abrir())
                {
                    var usuario = new TAB_Usuarios();
                    db.Set<TAB_Usuarios>().Add(usuario);
                    db.SaveChanges();
                    HttpContext.Current.Items[DataBaseEntities.ChaveUsuarioApi] = usuario.Cod;

                    string pasta = HttpContext.Current.Server.MapPath("~/Arquivos/Temp/");
                    Directory.CreateDirectory(pasta);
                    // The header is followed by an empty line and then one data row for company
                    // 9999.
                    File.WriteAllLines(Path.Combine(pasta, "Planilha_EstoquesECustos_" + usuario.Cod + ".csv"), new[]
                    {
                        "Código da Empresa;Tipo de Estoque;Código do Produto;Quantidade de Estoque *",
                        "",
                        "9999;1;5;10"
                    }, Encoding.UTF8);
                }

                string guid = "importacao_estoques";
                new RegrasDeNegocio.ImportadorDados.EstoquesECustos().ImportarArquivo(guid, Acao.Importar, HttpContext.Current, Encoding.UTF8);

                var status = ProgressBar.RetornaStatusProgresso(guid, HttpContext.Current);
                // The run still reports success. The row's failure appears in the log as its
                // company, stock type and product, followed by the reason in brackets.
                Assert.Equal("Estoques/Custos importados com sucesso!", status.Mensagem);
                Assert.Contains("Empresa 9999 | Tipo de Estoque 1 | Produto 5 [Empresa não encontrada.]", status.Log.ToString());
            }
            finally
            {
                restaurar();
            }
        }
    }
}
