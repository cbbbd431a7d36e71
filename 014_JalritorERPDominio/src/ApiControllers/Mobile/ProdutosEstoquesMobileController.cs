/*
 * Serves a mobile GET endpoint that returns available stock per active product and company. It
 * validates the request and picks the company codes, either from a configured comma list or from
 * the companies the permission rules allow. It then left-joins products to the available-stock
 * query, adds own stock summed from the stock view, optionally narrows rows to the active
 * employee's product groups, and maps each row to ProdutoEstoqueDisponivel. Failures are reported
 * to the portal and answered with 400 or 500.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class ProdutosEstoquesMobileController : ApiController
    {
        [HttpGet]
        [Route("ProdutosEstoquesMobile")]
        public IHttpActionResult GetEstoqueDisponivel()
        {
            // Declared outside the try so both catch blocks can hand it to the error report; it is
            // still null when validation throws first.
            DataBaseEntities db = null;

            try
            {
                // Runs before any database work; a RegraDeNegocioException thrown here becomes a
                // BadRequest.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                List<int> codEmpresas;

                // A null or empty setting falls back to the user's permitted companies; otherwise
                // a value such as "1,3" becomes [1, 3], and any non-numeric entry makes int.Parse
                // throw, ending in InternalServerError.
                if (string.IsNullOrEmpty(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile))
                    codEmpresas = new RegrasDeNegocio.Usuario.Permissao(db).QueryEmpresas().ToList();
                else
                    //NÃO SERÃO TRADUZIDOS PELA API, É O CODIGO DAS EMPRESAS REPRESENTADAS EM ESTOQUE. NÃO É A EMPRESA DA API!!!
                    codEmpresas = Array.ConvertAll(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile.Split(','), int.Parse).ToList();

                var queryDisp = new EstoqueDisponivel(db).Query(codEmpresas);

                // SelectMany with DefaultIfEmpty acts as a left join, so a product with no
                // available-stock row still appears, with CodEmpresas and Estoque coalesced to 0
                // through the nullable casts; a product with rows for two companies yields two
                // rows. Inactive products and the three listed codes are excluded.
                var query = db.TAB_Produtos.SelectMany(
                    p => queryDisp.Where(x => x.CodProdutos == p.Cod).DefaultIfEmpty(),
                    (p, disp) => new
                    {
                        p,
                        disp
                    }).Where(x => x.p.Ativo == true && x.p.Cod != 777777 && x.p.Cod != 888888 && x.p.Cod != 999999)
                    .Select(x => new
                    {
                        CodProdutos = x.p.Cod,
                        CodEmpresas = (int?)x.disp.CodEmpresas ?? 0,
                        CodProdutosGrupos = x.p.CodProdutosGrupos,
                        Estoque = (decimal?)x.disp.Saldo ?? 0,
                        EstoqueProprio = db.VIEW_ProdutosEstoque
                            .Where(est =>
                                est.CodProdutos == x.p.Cod
                                &&
                                est.CodEmpresas == x.disp.CodEmpresas
                                &&
                                (int)est.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque)
                            .GroupBy(est => new { est.CodProdutos })
                            .Select(g => g.Sum(s => s.EstoqueAtual))
                            .FirstOrDefault()
                    });

                // When enabled, a row is kept if its product group is among the active employee's
                // groups, or if the product has a matching TAB_ProdutosKit row, since the
                // comparison only holds when the left join found one.
                if (ConversorHelper.Bool(db.ConfGeral.UsarControleVendedorGrupos))
                {
                    var codFuncionario = db.UsuarioAtivo.CodFuncionarios;

                    query = query.SelectMany(
                        p => db.TAB_ProdutosKit.Where(x => x.CodProdutos == p.CodProdutos).DefaultIfEmpty(),
                        (p, prodKit) => new
                        {
                            p,
                            prodKit
                        })
                        .Where(x =>
                            db.TAB_FuncionariosProdutosGrupos.Where(f => f.CodFuncionarios == codFuncionario).Select(f => f.CodProdutosGrupos).Contains(x.p.CodProdutosGrupos)
                            ||
                            x.p.CodProdutos == x.prodKit.CodProdutos)
                        .Select(x => x.p);
                }

                // The whole query is executed here in one round trip, without change tracking.
                var disponiveis2 = query.AsNoTracking().ToList();

                var listaProdutosDisponiveis = new List<ProdutoEstoqueDisponivel>();

                foreach (var p in disponiveis2)
                {
                    listaProdutosDisponiveis.Add(new ProdutoEstoqueDisponivel()
                    {
                        CodProduto = p.CodProdutos,
                        CodEmpresa = p.CodEmpresas,
                        EstoqueDisponivel = ConversorHelper.Double(p.Estoque),
                        EstoqueProprio = ConversorHelper.Double(p.EstoqueProprio)
                    });
                }

                return Ok(listaProdutosDisponiveis);
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                // Uses the same db instance, which may be null if the failure came before it was
                // created.
                new Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.APIMobile);

                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.APIMobile);

                return InternalServerError(ex);
            }
        }
    }
}
