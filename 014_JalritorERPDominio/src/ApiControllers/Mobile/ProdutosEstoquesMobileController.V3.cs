/*
 * Serves a mobile GET endpoint that returns, for each active product and each company the caller
 * may see (plus companies listed in the general configuration), the available stock and the own
 * stock. It validates the request, then builds one deferred query: a product-by-company cross join
 * with a left join on stock rows. The query is narrowed by a predicate, by product group flags and
 * optionally by the employee's allowed groups, and only then run. Errors are reported to the
 * portal and mapped to 400 or 500.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using System.Web.Http;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class ProdutosEstoquesMobileController : ApiController
    {
        [HttpGet]
        [Route("v3/ProdutosEstoquesMobile")]
        public IHttpActionResult GetEstoqueDisponivel_v3()
        {
            // Declared outside the try so both catch blocks can hand it to error reporting; it is
            // still null if validation fails.
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();
                var codEmpresas = new Permissao(db).QueryEmpresas(0).ToList();
                // The setting holds comma-separated company codes, e.g. "3,5" adds 3 and 5; a
                // non-numeric entry makes int.Parse throw, which ends in the generic 500 branch.
                if (!string.IsNullOrEmpty(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile))
                    codEmpresas.AddRange(Array.ConvertAll(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile.Split(','), int.Parse).ToList());

                var queryDisp = new EstoqueDisponivel(db).asConsiderarEmpresasUsuario(true).Query(codEmpresas.Distinct().ToList());

                // Starting from an always-true predicate lets each And only narrow the filter;
                // AsExpandable below lets LinqKit expand it for Entity Framework.
                Expression<Func<ProdutoEstoqueDisponivel, bool>> predicate = PredicateBuilder.True<ProdutoEstoqueDisponivel>();
                predicate = predicate.And(x => x.Ativo == true);
                predicate = predicate.And(x => x.CodProduto != 777777);
                predicate = predicate.And(x => x.CodProduto != 888888);
                predicate = predicate.And(x => x.CodProduto != 999999);

                // Every product is paired with every selected company. DefaultIfEmpty keeps pairs
                // with no Estoque row, giving EstoqueProprio 0 and a null LocalEstoqueProprio. A
                // Sum over no rows yields null, which the double? cast turns into 0.
                var query = db.TAB_Produtos
                .SelectMany(p => db.TAB_Empresas.Where(x => codEmpresas.Distinct().Contains(x.Cod)),
                            (p, emp) => new { p, emp })
                .SelectMany(
                    it => db.VIEW_ProdutosEstoque
                           .Where(x => x.CodProdutos == it.p.Cod && x.CodEmpresas == it.emp.Cod && (int)x.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque)
                           .DefaultIfEmpty(),
                    (it, est) => new ProdutoEstoqueDisponivel()
                    {
                        Ativo = it.p.Ativo ?? false,
                        CodProduto = it.p.Cod,
                        CodEmpresa = it.emp.Cod,
                        CodProdutosGrupos = it.p.CodProdutosGrupos ?? 0,
                        EstoqueDisponivel = (double?)queryDisp.Where(x => x.CodProdutos == it.p.Cod && x.CodEmpresas == it.emp.Cod).Sum(x => x.Saldo) ?? 0,
                        EstoqueProprio = (double?)est.EstoqueAtual ?? 0,
                        LocalEstoqueProprio = est.LocalEstoque
                    })
                    .AsExpandable()
                    .Where(predicate);

                // A product passes when its group has NaoIntegrarMobile false or null. It also
                // passes when no group row matches, because then no row has NaoIntegrarMobile true.
                query = query.Where(p => !db.TAB_ProdutosGrupos.Any(g => g.Cod == p.CodProdutosGrupos && g.NaoIntegrarMobile == true));

                if ((db.ConfGeral.UsarControleVendedorGrupos).Bool())
                {
                    var codFuncionario = db.UsuarioAtivo.CodFuncionarios;
                    // Keeps only products whose group is assigned to the active user's employee; a
                    // product without a group was mapped to 0 above.
                    query = query.Where(p => db.TAB_FuncionariosProdutosGrupos.Where(f => f.CodFuncionarios == codFuncionario)
                                                                              .Select(f => f.CodProdutosGrupos)
                                                                              .Contains((int?)p.CodProdutosGrupos));
                }

                // Nothing runs against the database until ToList; AsNoTracking skips change
                // tracking for this read-only result.
                return Ok(query.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule failures return 400 with the built message; this catch must
                // precede the general one.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Aplicativo.Mobile);
                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Aplicativo.Mobile);
                return InternalServerError(e);
            }
        }
    }
}
