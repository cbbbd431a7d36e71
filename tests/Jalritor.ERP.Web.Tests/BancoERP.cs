// The rows the API tests read in the ERP's database that the web host's start made, saved through
// the model of Jalritor.ERP.Dominio: the general settings (no plan, two stock types), an API user, the API tokens of five kinds, a company and its
// city, a sale document of it, customers of the API user's seller (one inactive, one with e-mails) and of another seller, the API user's permissions (payables blocked), titles of a customer, a menu entry the user holds, an order of today, a store with its categories, an automatic SQL routine, two employees, a crop and the
// API user's and another user's price types; the Azure DevOps webhooks' rows are in BancoERP.Rotinas.
using System;
using System.Linq;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.SqlServer;
using System.Data.SqlClient;
using Evvavex.Cryptography.Aes;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Web.Tests
{
    internal static partial class BancoERP
    {
        public const string TokenPortalCliente = "5b1e0c2a-portal-cliente";
        public const string TokenMobile = "9f4d7a31-mobile";
        public const string TokenCorteva = "7c22e9d0-corteva";
        public const string TokenIhara = "3a90b6e1-ihara";
        public const string TokenRotinas = "0d8e4b27-rotinas";
        public const string LoginApi = "integracao";
        public const string SenhaApi = "s3nha!";

        public static int CodEmpresa { get; private set; }
        public static int CodDavOS { get; private set; }
        public static int CodECommerce { get; private set; }
        public static int CodRotinaSQL { get; private set; }
        public static string ConexaoERP { get; private set; }

        private class Configuracao : DbConfiguration
        {
            public Configuracao()
            {
                SetProviderServices(SqlProviderServices.ProviderInvariantName, SqlProviderServices.Instance);
                SetManifestTokenResolver(new Versao());
            }
        }

        private class Versao : IManifestTokenResolver
        {
            public string ResolveManifestToken(System.Data.Common.DbConnection connection) => "2008";
        }

        public static void Criar(string erp)
        {
            DbConfiguration.SetConfiguration(new Configuracao());
            ConexaoERP = erp;

            using (var db = new DataBaseEntities(erp))
            {
                var usuario = new TAB_Usuarios { Descricao = "Integração", Login = LoginApi, Senha = AesHelper.EncryptText(SenhaApi), Ativo = true, CodFuncionarios = 1 };
                db.TAB_Usuarios.Add(usuario);
                db.TAB_Funcionarios.Add(new TAB_Funcionarios { Cod = 1, Descricao = "Ana Vendedora", CPF = "123.456.789-09", CodCidades = 0, Ativo = true });
                db.TAB_Funcionarios.Add(new TAB_Funcionarios { Cod = 2, Descricao = "Bruno Desligado", CPF = "987.654.321-00", CodCidades = 5, Ativo = false });
                db.TAB_Culturas.Add(new TAB_Culturas { Descricao = "Soja" });
                // Customers' keys set apart from the users' CRM account (0), which EF would otherwise take for theirs
                var fazenda = db.TAB_Clientes.Add(new TAB_Clientes { Cod = 101, Descricao = "Fazenda Boa Vista", CPF = "11122233344", TipoPessoa = false, Cliente = true, Ativo = true, CodVendedores = 1 });
                db.TAB_Clientes.Add(new TAB_Clientes { Cod = 102, Descricao = "Sitio Inativo", CPF = "55566677788", TipoPessoa = false, Cliente = true, Ativo = false, CodVendedores = 1 });
                db.TAB_Clientes.Add(new TAB_Clientes { Cod = 103, Descricao = "Granja de Outro Vendedor", CPF = "99988877766", TipoPessoa = false, Cliente = true, Ativo = true, CodVendedores = 2 });
                // The general settings (the row the database updater seeds), with no contracted plan, and stock types in slots 1 and 3
                var geral = db.Set<TAB_ConfiguradorGeral>().Single();
                geral.TipoEstoque1 = "Próprio"; geral.TipoEstoque1Cli = "N";
                geral.TipoEstoque3 = "Em poder de terceiros"; geral.TipoEstoque3Cli = "S"; geral.TipoEstoque3ControlarGradeLote = true;
                // A company in its city, and an auxiliary sale document (DAV-OS) of it not printed yet
                var cidade = new TAB_Cidades { Descricao = "Passo Fundo", Estado = "RS", CodCidadeIBGE = 4314100, CodEstadoIBGE = 43 };
                db.TAB_Cidades.Add(cidade);
                db.SaveChanges();
                // Two invoice e-mails and a general one of the first customer
                db.TAB_ClientesEmail.Add(new TAB_ClientesEmail { CodClientes = fazenda.Cod, Tipo = TipoEmail.NotaFiscal, Email = "nfe@boavista.test" });
                db.TAB_ClientesEmail.Add(new TAB_ClientesEmail { CodClientes = fazenda.Cod, Tipo = TipoEmail.NotaFiscal, Email = "fiscal@boavista.test" });
                db.TAB_ClientesEmail.Add(new TAB_ClientesEmail { CodClientes = fazenda.Cod, Tipo = TipoEmail.Geral, Email = "contato@boavista.test" });
                var empresa = new TAB_Empresas { Descricao = "Agro Loja", RazaoSocial = "Agro Loja Comercio de Insumos Ltda", CNPJ = "12345678000195", CodCidades = cidade.Cod, Ativo = true };
                db.TAB_Empresas.Add(empresa);
                db.SaveChanges();
                CodEmpresa = empresa.Cod;
                var dav = new TAB_OrdensServicosNew { CodEmpresas = empresa.Cod, NumeroDAV = 1 };
                db.TAB_OrdensServicosNew.Add(dav);
                db.SaveChanges();
                CodDavOS = dav.Cod;

                // The API user (seller 1) sees the records of the sellers enabled for it
                db.TAB_UsuariosPermissoes.Add(new TAB_UsuariosPermissoes { CodUsuarios = usuario.Cod, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados, BloquearContasReceber = 0, BloquearContasPagar = 1 });

                // An order of seller 1's customer taken today, with one item
                var pedido = db.TAB_Pedidos.Add(new TAB_Pedidos { Numero = 501, CodEmpresas = empresa.Cod, CodClientes = fazenda.Cod, CodFuncionarios = 1, Status = 1, Data = DateTime.Today });
                db.SaveChanges();
                db.TAB_PedidosItens.Add(new TAB_PedidosItens { CodPedidos = pedido.Cod, Item = 1, CodProdutos = 1, Quantidade = 2m, ValorUnidade = 9m, ValorTotal = 18m, PrecoTabela = 10m });

                // A store whose categories are registered apart: one of its own, one tied to a product group
                var loja = db.TAB_ECommerce.Add(new TAB_ECommerce { Cod = 201, CodEmpresas = empresa.Cod, OrigemCategorias = OrigemCategorias.CadastrarCategorias });
                db.SaveChanges();
                CodECommerce = loja.Cod;
                db.TAB_EcommerceCategorias.Add(new TAB_EcommerceCategorias { CodECommerce = loja.Cod, Descricao = "Sementes", NivelPosicao = 1 });
                db.TAB_EcommerceCategorias.Add(new TAB_EcommerceCategorias { CodECommerce = loja.Cod, CodProdutosGrupos = 5, Descricao = "Grupo de produtos", NivelPosicao = 2 });

                // An automatic SQL routine (the scheduled jobs call it back over the API)
                var rotina = db.TAB_RotinasAutomaticasRotinasSQL.Add(new TAB_RotinasAutomaticasRotinasSQL { Descricao = "Registra tipo de telefone", ExpressaoCrontab = "0 1 * * *", SQLExecutar = "INSERT INTO TAB_TelefonesTipos (Descricao) VALUES ('Celular da rotina')", NaoEnviarAvisoFalha = true });
                db.SaveChanges();
                CodRotinaSQL = rotina.Cod;

                // The API user holds menu entry 370
                db.TAB_UsuariosMenu.Add(new TAB_UsuariosMenu { CodUsuarios = usuario.Cod, CodMenu = 370 });

                // A receivable of seller 1's customer partly paid, one settled, and a payable (which the user may not see)
                db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "1001", Sequencia = 1, CodEmpresas = empresa.Cod, CodVendedores = 1, CodClientes = fazenda.Cod, Valor = 100m, ValorPago = 40m, DataEmissao = new DateTime(2026, 11, 2), DataProgramacao = new DateTime(2026, 12, 2) });
                db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "1002", Sequencia = 1, CodEmpresas = empresa.Cod, CodVendedores = 1, CodClientes = fazenda.Cod, Valor = 50m, ValorPago = 50m, DataEmissao = new DateTime(2026, 11, 2), DataProgramacao = new DateTime(2026, 12, 2) });
                db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "P", Numero = "9001", Sequencia = 1, CodEmpresas = empresa.Cod, CodVendedores = 1, CodClientes = fazenda.Cod, Valor = 70m, ValorPago = 0m, DataEmissao = new DateTime(2026, 11, 2), DataProgramacao = new DateTime(2026, 12, 2) });

                // A price type of the API user and one of another user
                db.TAB_UsuariosProdutosPrecosTipos.Add(new TAB_UsuariosProdutosPrecosTipos { CodUsuarios = usuario.Cod, CodProdutosPrecosTipos = 3 });
                db.TAB_UsuariosProdutosPrecosTipos.Add(new TAB_UsuariosProdutosPrecosTipos { CodUsuarios = usuario.Cod + 1, CodProdutosPrecosTipos = 4 });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.PortalCliente, Token = TokenPortalCliente });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.Mobile, Token = TokenMobile });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.Integracao_Corteva, Token = TokenCorteva });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.Integracao_Ihara, Token = TokenIhara });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.RotinasAutomaticas, Token = TokenRotinas });
                db.SaveChanges();

                CriarMobile(db, empresa, cidade);
                CriarRotinas(db);
            }
        }
    }
}
