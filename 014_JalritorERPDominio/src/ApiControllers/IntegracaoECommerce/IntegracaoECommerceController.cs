using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.IntegracaoECommerce.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.IntegracaoECommerce
{
    /// <summary>
    /// The store sync that PDVSinc's e-commerce screen posts on its timer. For each store listed: its
    /// orders not yet brought in are saved as sales orders or pre-sales (IntegrarPedidos), and the
    /// products linked to it whose available stock changed since they were last sent go to the store
    /// (IntegrarProduto, up to 25 a run). Failures of single orders or stores are answered together
    /// as a bad request after the rest is done; when nothing was new, with the message PDVSinc takes
    /// for success.
    /// </summary>
    [RoutePrefix("api")]
    public class IntegracaoECommerceController : ApiController
    {
        private const string SemNovosPedidos = "Não há novos pedidos para serem sincronizados.";

        [HttpPost]
        [Route("v2/IntegracaoECommerce")]
        public IHttpActionResult PostIntegracaoECommerce([FromBody] List<ConfiguracaoECommerce> configuracoes)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Integracao_ECommerce);

                var erros = new List<string>();
                int integrados = 0;

                foreach (var configuracao in configuracoes ?? new List<ConfiguracaoECommerce>())
                {
                    try
                    {
                        var db = new DataBaseEntities();
                        var eCommerceConfiguracao = new ConfiguracaoEcommerce(configuracao.Cod, db).RetornaConfiguracao();

                        if (configuracao.IntegrarPedidos)
                            integrados += IntegrarPedidos(db, configuracao, new ECommerces(eCommerceConfiguracao), erros);

                        if (configuracao.IntegrarProdutos)
                            integrados += IntegrarProdutos(db, configuracao.Cod, eCommerceConfiguracao);
                    }
                    catch (Exception ex)
                    {
                        erros.Add("E-commerce " + configuracao.Cod + ": " + ex.Message);
                    }
                }

                if (erros.Any())
                    throw new RegraDeNegocioException(string.Join(Environment.NewLine, erros));

                if (integrados == 0)
                    throw new RegraDeNegocioException(SemNovosPedidos);

                return Ok(integrados);
            }
            catch (RegraDeNegocioException ex)
            {
                // PDVSinc reads the answer's text as the error message
                return ResponseMessage(new HttpResponseMessage(HttpStatusCode.BadRequest) { Content = new StringContent(ex.Message) });
            }
            catch (HttpResponseException)
            {
                throw;
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// The store's orders of each status asked for (all statuses when none), created from the
        /// given number of days ago on, page by page; an order already saved as a sales order or
        /// pre-sale not cancelled is skipped. Each order is saved on its own context; its failure
        /// is added to the errors. Returns how many were saved.
        /// </summary>
        private int IntegrarPedidos(DataBaseEntities db, ConfiguracaoECommerce configuracao, ECommerces integracao, List<string> erros)
        {
            const int porPagina = 20;
            int integrados = 0;

            foreach (string status in (configuracao.StatusPedidoIntegrar ?? new List<string>()).Where(s => !string.IsNullOrWhiteSpace(s)).DefaultIfEmpty(null))
            {
                for (int pagina = 0; ; pagina++)
                {
                    var retorno = integracao.RetornaPedidos(new PedidoFiltros
                    {
                        CodECommerce = configuracao.Cod,
                        Status = status,
                        DataInicial = DateTime.Today.AddDays(-configuracao.DiasSincronizacaoPedidos),
                        DataFinal = DateTime.Now,
                        PaginaCorrente = pagina,
                        RegistrosPorPagina = porPagina
                    });

                    foreach (var pedido in retorno.ListaPedidos)
                    {
                        if (db.TAB_Pedidos.Any(p => p.CodECommerce == configuracao.Cod && p.IntegracaoID == pedido.Id && p.Situacao != "C")
                            || db.TAB_PreVenda.Any(p => p.NumeroOrigem == pedido.Numero && p.Situacao != "C"))
                            continue;

                        try
                        {
                            new IntegrarPedidos().Integrar(pedido.Id, configuracao.Cod, integracao, pedido.CompradorCPFCNPJ);
                            integrados++;
                        }
                        catch (RegraDeNegocioException ex)
                        {
                            erros.Add("E-commerce " + configuracao.Cod + ", pedido " + pedido.Numero + ": " + ex.Message);
                        }
                    }

                    if (retorno.ListaPedidos.Count == 0 || (pagina + 1) * porPagina >= retorno.TotalPedidos)
                        break;
                }
            }

            return integrados;
        }

        /// <summary>
        /// The store's products whose available stock changed after they were last sent (or that
        /// were never sent), up to 25, handed to the store. Returns how many were sent.
        /// </summary>
        private int IntegrarProdutos(DataBaseEntities db, int codECommerce, ECommerceConfiguracao eCommerceConfiguracao)
        {
            var produtos = (from pe in db.TAB_ProdutosECommerce
                            join disponivel in db.TAB_ECommerceProdutosDisponivel on pe.CodProdutos equals disponivel.CodProdutos
                            where pe.CodECommerce == codECommerce && (pe.DataIntegracao == null || disponivel.DataUltimaAlteracao > pe.DataIntegracao)
                            select pe.CodProdutos).Distinct().OrderBy(c => c).Take(25).ToList();

            if (produtos.Count > 0)
                new IntegrarProduto(eCommerceConfiguracao, db).Integrar(codECommerce, produtos.Select(c => new FiltrosProdutosIntegrar { Cod = c }).ToList(), OrigemIntegracao.Modal);

            return produtos.Count;
        }
    }
}
