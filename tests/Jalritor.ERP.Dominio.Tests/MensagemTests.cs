using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Message sending: a WhatsApp provider configured in the database, a template message sent
    /// through EnvioMensagem to the Cloud API stand-in's address on this machine (App.config), the
    /// contact and the history written back.
    /// </summary>
    public class MensagemTests : IClassFixture<SqlServerStub>
    {
        private const int PortaWhatsapp = 47814;
        private readonly SqlServerStub _servidor;

        public MensagemTests(SqlServerStub servidor)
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
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ConfiguradorProvedores') IS NULL CREATE TABLE TAB_ConfiguradorProvedores (Cod int IDENTITY(1,1) PRIMARY KEY, TipoProvedor int NOT NULL, HabilitarEnvioSMSLongo bit NOT NULL, Descricao varchar(100) NULL, TipoAmbiente int NOT NULL, Token varchar(500) NULL, Usuario varchar(100) NULL, Senha varchar(100) NULL, PhoneNumberId varchar(100) NULL, WhatsappBusinessId varchar(100) NULL, AccessToken varchar(500) NULL, IdAplicativo varchar(100) NULL, RespostaPadrao varchar(1000) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ProvedoresContatos') IS NULL CREATE TABLE TAB_ProvedoresContatos (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(100) NULL, Numero varchar(20) NULL, OrigemContato tinyint NOT NULL, CodFuncionarios int NULL, CodTelefones int NULL, CodClientes int NULL, CodUsuarios int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_MensagensProvedores') IS NULL CREATE TABLE TAB_MensagensProvedores (Cod int IDENTITY(1,1) PRIMARY KEY, IdMensagemMeta varchar(200) NULL, ConteudoMensagem varchar(max) NULL, Erro varchar(max) NULL, MensagemRecebida bit NOT NULL, CaminhoArquivo varchar(500) NULL, DataEnvio datetime NOT NULL, NomeArquivo varchar(200) NULL, CodUsuarios int NULL, CodProvedoresContatos int NULL, CodTemplatesMensagens int NULL, CodConfiguradorProvedores int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_MensagensProvedoresErros') IS NULL CREATE TABLE TAB_MensagensProvedoresErros (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(max) NULL, Data datetime NOT NULL)");
            }
        }

        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString("ERP"));
            db.SessionUser = new SessionUser { Cod = 7, CodigoCliente = 42 };
            return db;
        }

        private int ProvedorWhatsapp(DataBaseEntities db)
        {
            db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguradorProvedores (TipoProvedor, HabilitarEnvioSMSLongo, Descricao, TipoAmbiente, PhoneNumberId, WhatsappBusinessId, AccessToken) VALUES (@p0, 0, 'WhatsApp da loja', @p1, '5511', 'waba-1', 'tk-loja')",
                (int)TipoProvedor.Whatsapp, (int)Repositorio.ModelERP.TipoAmbienteProvedor.Producao);
            return db.TAB_ConfiguradorProvedores.Max(p => p.Cod);
        }

        private static ParametrosEnvioMensagem Mensagem(int codProvedor, string telefone)
        {
            return new ParametrosEnvioMensagem
            {
                TelefoneDestinatario = telefone,
                ConteudoMensagem = "Olá {{1}}, seu pedido saiu para entrega.",
                OrigemContato = OrigemContato.Avulso,
                Whatsapp = new ConfiguracoesWhatsapp { NomeTemplate = "pedido_enviado", CodConfiguradorProvedores = codProvedor, ComponentesTemplate = new List<string> { "Maria" } }
            };
        }

        [Fact]
        public void MensagemWhatsappSaiPeloProvedorConfiguradoEFicaNoHistorico()
        {
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{PortaWhatsapp}/");
            ouvinte.Start();
            try
            {
                string caminho = null, corpo = null, autorizacao = null;
                var atendimento = Task.Run(() =>
                {
                    var contexto = ouvinte.GetContext();
                    caminho = contexto.Request.Url.AbsolutePath;
                    autorizacao = contexto.Request.Headers["Authorization"];
                    using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                        corpo = leitor.ReadToEnd();
                    var resposta = Encoding.UTF8.GetBytes("{\"messages\":[{\"id\":\"wamid.901\"}]}");
                    contexto.Response.ContentType = "application/json";
                    contexto.Response.OutputStream.Write(resposta, 0, resposta.Length);
                    contexto.Response.Close();
                });

                int codProvedor;
                using (var db = Abrir())
                {
                    codProvedor = ProvedorWhatsapp(db);
                    new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codProvedor), db).EnviarMensagem(Mensagem(codProvedor, "(11) 98765-4321"));
                }

                Assert.True(atendimento.Wait(TimeSpan.FromSeconds(30)));
                Assert.Equal("/v18.0/5511/messages", caminho);
                Assert.Equal("Bearer tk-loja", autorizacao);
                Assert.Contains("5511987654321", corpo);
                Assert.Contains("pedido_enviado", corpo);

                using (var db = Abrir())
                {
                    var contato = db.TAB_ProvedoresContatos.Single(c => c.Numero == "5511987654321");
                    Assert.Equal(OrigemContato.Avulso, contato.OrigemContato);
                    var historico = db.TAB_MensagensProvedores.Single(m => m.CodProvedoresContatos == contato.Cod);
                    Assert.Equal("wamid.901", historico.IdMensagemMeta);
                    Assert.Equal("Olá Maria, seu pedido saiu para entrega.", historico.ConteudoMensagem);
                    Assert.Equal(codProvedor, historico.CodConfiguradorProvedores);
                    Assert.Equal(7, historico.CodUsuarios);
                }
            }
            finally
            {
                ouvinte.Close();
            }
        }

        [Fact]
        public void NumeroInvalidoNaoSaiEFicaNosErros()
        {
            using (var db = Abrir())
            {
                var codProvedor = ProvedorWhatsapp(db);
                var antes = db.TAB_MensagensProvedoresErros.Count();

                var erro = Assert.Throws<RegraDeNegocioException>(() => new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codProvedor), db).EnviarMensagem(Mensagem(codProvedor, "3333-4444")));

                Assert.Contains("formato inválido", erro.Message);
                Assert.Equal(antes + 1, db.TAB_MensagensProvedoresErros.Count());
                Assert.False(db.TAB_ProvedoresContatos.Any(c => c.Numero.EndsWith("33334444")));
            }
        }

        [Fact]
        public void ProvedorDeOutroTipoNaoServeParaWhatsapp()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguradorProvedores (TipoProvedor, HabilitarEnvioSMSLongo, Descricao, TipoAmbiente) VALUES (@p0, 0, 'SMS', 2)", (int)TipoProvedor.Zenvia);
                var codSms = db.TAB_ConfiguradorProvedores.Max(p => p.Cod);

                var erro = Assert.Throws<RegraDeNegocioException>(() => new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codSms), db));
                Assert.Contains("Provedor Whatsapp não encontrado", erro.Message);
            }
        }
    }
}
