using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Auryn.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    /// <summary>
    /// Kind of the platform's product an ERP product is linked to (TAB_AurynProdutos) and an item line
    /// of a pending order stands for.
    /// </summary>
    enum CodigoIntegracaoProduto
    {
        Livro = 1,
        ProdutoEncadernado = 2,
        Estojo = 3,
        ProdutoImpressao = 4
    }

    /// <summary>
    /// Something that keeps an order from becoming a service order; the key names the product,
    /// customer or field it is about.
    /// </summary>
    class Log
    {
        public string Chave { get; set; }
        public string Descricao { get; set; }
        public TipoLog TipoLog { get; set; }
    }

    /// <summary>
    /// Imports the order platform's orders as service orders. An order whose customer or products are
    /// not linked to the ERP, or have no price, is held as pending with what is missing; a pending
    /// order becomes a service order once its links exist.
    /// </summary>
    public partial class Integracao
    {
        private DataBaseEntities db;
        private readonly Jalritor.Integracoes.Auryn.Auryn auryn;
        private TAB_AurynConfiguracoes aurynConf;
        private List<Log> Logs = new List<Log>();
        private List<TAB_AurynProdutos> AurynProdutos = new List<TAB_AurynProdutos>();
        private int CodCliente;

        /// <summary>
        /// The platform's orders are read with its login and password; without a context the class
        /// creates its own.
        /// </summary>
        public Integracao(string login, string senha, DataBaseEntities dataBase = null)
        {
            auryn = new Jalritor.Integracoes.Auryn.Auryn(login, senha);
            db = dataBase;
        }

        /// <summary>
        /// Imports the platform's orders, or only the order idOrdem when it is not 0. The orders are
        /// taken whatever their status; one already opened as a service order, or already held as
        /// pending, is left as it is.
        /// </summary>
        public void IntegrarOrdemServico(int idOrdem)
        {
            CarregaVariaveis(null);
            CarregaConfiguracao();

            List<Pedido> pedidos = auryn.RetornaPedidos(TodosStatus, out string statusPedido, idOrdem);

            foreach (Pedido pedido in pedidos)
                IntegrarPedido(pedido);
        }

        /// <summary>
        /// Status ids of the platform's orders (small numbers): every one is accepted.
        /// </summary>
        private static readonly List<int> TodosStatus = Enumerable.Range(0, 1000).ToList();

        private void IntegrarPedido(Pedido pedido)
        {
            // An order without items has nothing to open; one already pending waits for its links.
            if (pedido.listaPedidoItens.Count == 0 || db.TAB_AurynPendencias.Any(pend => pend.NumeroPedido == pedido.CodPedido))
                return;

            Logs = new List<Log>();
            CodCliente = db.TAB_AurynClientes.Where(cli => cli.CodAurynCliente == pedido.CodAurynClientes).Select(cli => cli.CodClientes).FirstOrDefault();

            // The customer's data go to the pending order when the order cannot be opened.
            pedido.cliente = auryn.RetornaCliente(pedido.IdUsuario);
            pedido.DescricaoAurynCliente = pedido.cliente.Descricao;

            if (CodCliente > 0)
                VerificaClienteBloqueado();

            foreach (PedidoItem item in pedido.listaPedidoItens)
            {
                switch ((item.TipoProduto ?? string.Empty).ToUpper())
                {
                    case "IMPRESSAO":
                        pedido.listaProdutoImpressao.Add(auryn.RetornaItemImpressao(item.CodProduto));
                        break;
                    case "PRODUTO":
                        pedido.listaProduto.Add(auryn.RetornaItemProduto(item.CodProduto));
                        break;
                    default:
                        pedido.listaProdutoLivro.Add(auryn.RetornaItemLivro(item.CodProduto));
                        break;
                }
            }

            // As for a pending order, prints come before books and books before other products.
            string tipoProduto = string.Empty;
            if (pedido.listaProdutoImpressao.Count > 0)
            {
                tipoProduto = "IMPRESSAO";
                pedido.listaProdutoImpressao = AjustaImpressoesDuplicadas(pedido.listaProdutoImpressao);
                foreach (ProdutoImpressao produto in pedido.listaProdutoImpressao)
                    VerificaProdutosAssociadosImpressao(produto.imagens, pedido.TabelaDePreco);
            }
            else if (pedido.listaProdutoLivro.Count > 0)
            {
                foreach (ProdutoLivro produto in pedido.listaProdutoLivro)
                {
                    // A book is opened as its cover and, when it has one, its case.
                    VerificaProdutosAssociadosLivro(produto);
                    if (produto.estojo.idEstojo > 0)
                        VerificaProdutosAssociadosEstojo(produto);
                }
            }
            else if (pedido.listaProduto.Count > 0)
            {
                tipoProduto = "PRODUTO";
                foreach (Jalritor.Integracoes.Auryn.Entidades.Produto produto in pedido.listaProduto)
                    VerificaProdutosAssociadosProduto(produto);
            }

            GravarOrdemServico(pedido, 0, tipoProduto);
        }

        /// <summary>
        /// Starts an import: the context given (or the one the class holds, or a new one), no logs
        /// and no customer yet.
        /// </summary>
        private void CarregaVariaveis(DataBaseEntities dataBase)
        {
            if (dataBase != null)
                db = dataBase;
            if (db == null)
                db = new DataBaseEntities();

            Logs = new List<Log>();
            AurynProdutos = new List<TAB_AurynProdutos>();
            CodCliente = 0;
        }

        /// <summary>
        /// Loads the integration's configuration once.
        /// </summary>
        private void CarregaConfiguracao()
        {
            if (aurynConf == null)
                aurynConf = new ConsultarConfiguracoes(db).RetornaConfiguracao();
        }

        /// <summary>
        /// A customer blocked in the ERP keeps the order from becoming a service order.
        /// </summary>
        private void VerificaClienteBloqueado()
        {
            int? bloqueado = db.TAB_Clientes.Where(cli => cli.Cod == CodCliente).Select(cli => cli.Bloqueado).FirstOrDefault();
            if (bloqueado == 1)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}", CodCliente),
                    Descricao = string.Format("Cliente {0} está bloqueado no ERP.", CodCliente),
                    TipoLog = TipoLog.Cliente,
                });
            }
        }

        /// <summary>
        /// The book's cover must be linked to an ERP product (by model, size and cover) with a price;
        /// that price becomes the cover's ERP value.
        /// </summary>
        private void VerificaProdutosAssociadosLivro(ProdutoLivro produtoLivro)
        {
            this.AurynProdutos = db.TAB_AurynProdutos.Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Livro
                                                              && x.CodigoIntegracaoModelo == produtoLivro.idModelo
                                                              && x.CodigoIntegracaoTamanho == produtoLivro.tamanho.id
                                                              && x.CodigoIntegracaoCapa == produtoLivro.capa.idCapa).ToList();

            TAB_AurynProdutos produtoAuryn = AurynProdutos.FirstOrDefault();
            if (produtoAuryn == null)
            {
                // The key is the one the pending order's book line looks its log up with.
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.Livro, produtoLivro.tamanho.id, produtoLivro.capa.idCapa),
                    Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", "Livro", produtoLivro.tipo + " - " + produtoLivro.nomeModelo, produtoLivro.tamanho.nome, produtoLivro.capa.nome),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            CarregaConfiguracao();

            decimal preco = VerificaPrecoProduto(produtoAuryn.CodProdutos.Int(), aurynConf.CodProdutosPrecosTipos, CodCliente);
            if (preco == 0)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.Livro, produtoLivro.tamanho.id, produtoLivro.capa.idCapa),
                    Descricao = string.Format("Produto Cod {0} não possui preço no ERP.", produtoAuryn.CodProdutos),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            produtoLivro.capa.valorProdutoERP = preco;
        }

        /// <summary>
        /// Raises what keeps the order from becoming a service order, one message per problem.
        /// </summary>
        private void GerarExceptionLog(Pedido pedido)
        {
            throw new RegraDeNegocioException(string.Format("Pedido {0} não integrado. {1}", pedido.CodPedido,
                string.Join(" ", Logs.Select(x => x.Descricao).Distinct())));
        }

        /// <summary>
        /// Fills the checklist items linked to the platform's JSON fields: on the service order
        /// (ordem) or on the pending order (pendencia). An order made from a pending one
        /// (codAurynPendencias) takes the values the pending order kept.
        /// </summary>
        private void GravarCamposCheckListObjeto(Pedido pedido, int codOrdem, TAB_OrdensServicosNew ordem, TAB_AurynPendencias pendencia, int codAurynPendencias)
        {
            if (ordem != null && codAurynPendencias > 0)
            {
                var valores = db.TAB_AurynPendenciasCheckListObjetos.Where(x => x.CodAurynPendencias == codAurynPendencias).ToList();
                foreach (var valor in valores)
                    ordem.TAB_OrdensServicosNewCheckListObjetos.Add(new TAB_OrdensServicosNewCheckListObjetos
                    {
                        CodOrdensServicosNew = codOrdem,
                        CodObjetosConfiguracaoCheckList = valor.CodObjetosConfiguracaoCheckList,
                        Valor = valor.Valor
                    });
                return;
            }

            MV_AurynConfiguracoesCheckListObjetos configuracoes = new ConsultarConfiguracoesCheckListObjetos(db).RetornaConfiguracoesCheckListObjetos();
            if (configuracoes == null)
                return;

            JToken json = JToken.FromObject(pedido);
            foreach (MV_AurynCampoCheckListObjeto campo in configuracoes.Campos)
            {
                string valor = LerCampoJSON(json, campo.DescricaoGrupo, campo.DescricaoCampo, campo.DescricaoCampoFilho);
                if (valor == null)
                    continue;

                if (ordem != null)
                    ordem.TAB_OrdensServicosNewCheckListObjetos.Add(new TAB_OrdensServicosNewCheckListObjetos
                    {
                        CodOrdensServicosNew = codOrdem,
                        CodObjetosConfiguracaoCheckList = campo.CodObjetosConfiguracaoCheckList,
                        Valor = valor
                    });
                else if (pendencia != null)
                    pendencia.TAB_AurynPendenciasCheckListObjetos.Add(new TAB_AurynPendenciasCheckListObjetos
                    {
                        CodObjetosConfiguracaoCheckList = campo.CodObjetosConfiguracaoCheckList,
                        Valor = valor
                    });
            }
        }

        /// <summary>
        /// The value of the first field found under the group, field and child names (in that
        /// order, each at any depth below the previous one, names compared without case; empty
        /// names are skipped). The platform sends books' parts as JSON inside text, which is read
        /// as JSON too. Null when the field is not there.
        /// </summary>
        private static string LerCampoJSON(JToken raiz, params string[] nomes)
        {
            List<JToken> atuais = new List<JToken> { raiz };
            foreach (string nome in nomes.Where(n => !string.IsNullOrWhiteSpace(n)).Select(n => n.Trim()))
            {
                atuais = atuais.SelectMany(Propriedades)
                               .Where(p => string.Equals(p.Name, nome, StringComparison.OrdinalIgnoreCase))
                               .Select(p => Expandir(p.Value)).ToList();
                if (atuais.Count == 0)
                    return null;
            }

            JToken valor = atuais.FirstOrDefault(v => v.Type != JTokenType.Null);
            if (valor == null || ReferenceEquals(valor, raiz))
                return null;

            return valor.Type == JTokenType.Object || valor.Type == JTokenType.Array ? valor.ToString(Formatting.None) : valor.ToString();
        }

        private static IEnumerable<JProperty> Propriedades(JToken token)
        {
            foreach (JToken filho in Expandir(token).Children())
            {
                if (filho is JProperty propriedade)
                {
                    yield return propriedade;
                    foreach (JProperty neta in Propriedades(propriedade.Value))
                        yield return neta;
                }
                else
                {
                    foreach (JProperty neta in Propriedades(filho))
                        yield return neta;
                }
            }
        }

        private static JToken Expandir(JToken token)
        {
            if (token.Type == JTokenType.String)
            {
                string texto = ((string)token ?? string.Empty).Trim();
                if (texto.StartsWith("{") || texto.StartsWith("["))
                {
                    try { return JToken.Parse(texto); }
                    catch (JsonReaderException) { }
                }
            }
            return token;
        }
    }
}
