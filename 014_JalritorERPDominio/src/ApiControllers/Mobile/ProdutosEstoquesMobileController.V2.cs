/*
 * Serves the v2 mobile stock listing. After the request is validated, it picks which companies
 * feed the available-stock sums. It then builds one row per product and per company the current
 * user may access, holding both available and own stock. Inactive rows and three fixed product
 * codes are dropped, and the rows can be narrowed further to the salesperson's product groups.
 * Everything is composed as one deferred LINQ query that only runs at ToList. Business-rule
 * failures return 400 and any other exception returns 500, both reported to the portal first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Evvavex.RegrasPromocoes;
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class ProdutosEstoquesMobileController : ApiController
    {
        [HttpGet]
        [Route("v2/ProdutosEstoquesMobile")]
        public IHttpActionResult GetEstoqueDisponivel_v2()
        {
            DataBaseEntities db = null;
            try
            {
                // Validation runs before the context exists, so a rejection thrown here reaches
                // the catch blocks with db still null.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();

                List<int> empresas;
                var filtraEmpresas = false;
                // With no configured integration companies, the sums use every company returned
                // for code 0. Otherwise only the configured codes are used.
                if (string.IsNullOrEmpty(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile))
                {
                    empresas = new Permissao(db).QueryEmpresas(0).ToList();
                }
                else
                {
                    // int.Parse accepts surrounding blanks, so "1, 2" works, but an empty entry
                    // such as "1,,2" throws FormatException and ends as a 500.
                    empresas = Array.ConvertAll(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile.Split(','), int.Parse).ToList();
                    filtraEmpresas = true;
                }

                var codUsuario = db.SessionUser.Cod;

                // Kept as a deferred query so the Sum calls in the projections below are
                // translated into the same SQL instead of running per row.
                var queryDisp = new EstoqueDisponivel(db).Query(empresas);

                // Starts as always-true and each And narrows it. It is applied to the projected
                // rows at the AsExpandable call, which lets LinqKit inline the expression.
                var filtro = PredicateBuilder.True<ProdutoEstoqueDisponivel>();
                filtro = filtro.And(x => x.Ativo == true);
                filtro = filtro.And(x => x.CodProduto != 777777);
                filtro = filtro.And(x => x.CodProduto != 888888);
                filtro = filtro.And(x => x.CodProduto != 999999);

                // Both branches pair products only with these user-accessible companies, whatever
                // the configured list holds.
                var empresasFiltradas = new Permissao(db).QueryEmpresas(codUsuario).ToList();

                IQueryable<ProdutoEstoqueDisponivel> empresasProdutos;

                // In this branch available stock is summed over all configured companies, so every
                // company row of one product carries the same total; own stock is still per
                // company.
                if (filtraEmpresas)
                {
                    // Every product is paired once with each distinct company that the current
                    // user may access.
                    empresasProdutos = (from p in db.TAB_Produtos
                                        from usuEmp in db.TAB_UsuariosEmpresas.Where(x => empresasFiltradas.Contains(x.CodEmpresas)).Select(x => new { x.CodEmpresas }).Distinct()
                                        select new ProdutoEstoqueDisponivel
                                        {
                                            // A null Ativo becomes false, so such products are
                                            // removed by the Ativo filter.
                                            Ativo = p.Ativo ?? false,
                                            CodProduto = p.Cod,
                                            CodEmpresa = usuEmp.CodEmpresas,
                                            CodProdutosGrupos = p.CodProdutosGrupos ?? 0,
                                            EstoqueDisponivel = (double?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0,

                                            EstoqueProprio = (double?)(from est in db.VIEW_ProdutosEstoque
                                                                      where (est.CodProdutos == p.Cod
                                                                      && est.CodEmpresas == usuEmp.CodEmpresas
                                                                      && est.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque)
                                                                      select est).GroupBy(x => new { x.CodProdutos })
                                                                      .Select(j => j.Sum(x => x.EstoqueAtual)).FirstOrDefault() ?? 0
                                        });
                }

                else
                {
                    // Here available stock is restricted to the row's own company. A product with
                    // balance 5 in company 1 and 3 in company 2 shows 5 and 3, not 8 on both rows.
                    empresasProdutos = (from p in db.TAB_Produtos
                                        from usuEmp in db.TAB_UsuariosEmpresas.Where(x => empresasFiltradas.Contains(x.CodEmpresas)).Select(x => new { x.CodEmpresas }).Distinct()
                                        select new ProdutoEstoqueDisponivel
                                        {
                                            Ativo = p.Ativo ?? false,
                                            CodProduto = p.Cod,
                                            CodEmpresa = usuEmp.CodEmpresas,
                                            CodProdutosGrupos = p.CodProdutosGrupos ?? 0,
                                            EstoqueDisponivel = (double?)queryDisp.Where(x => x.CodProdutos == p.Cod
                                               && x.CodEmpresas == usuEmp.CodEmpresas
                                                ).Sum(x => x.Saldo) ?? 0,

                                            EstoqueProprio = (double?)(from est in db.VIEW_ProdutosEstoque
                                                                      where (est.CodProdutos == p.Cod
                                                                      && est.CodEmpresas == usuEmp.CodEmpresas
                                                                      && est.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque)
                                                                      select est).GroupBy(x => new { x.CodProdutos })
                                                                      .Select(j => j.Sum(x => x.EstoqueAtual)).FirstOrDefault() ?? 0
                                        });
                }

                var query = empresasProdutos.AsExpandable().Where(filtro);

                // Keeps only products whose group is linked to the active user's employee. A
                // product without a group was mapped to 0 and survives only if group 0 is linked.
                if (ConversorHelper.Bool(db.ConfGeral.UsarControleVendedorGrupos))
                {
                    var codFuncionario = db.UsuarioAtivo.CodFuncionarios;
                    query = query.Where(p => db.TAB_FuncionariosProdutosGrupos.Where(f => f.CodFuncionarios == codFuncionario).Select(f => (int?)f.CodProdutosGrupos).Contains((int?)p.CodProdutosGrupos));
                }

                // The whole composed query executes once here, and the returned entities are not
                // change-tracked.
                return Ok(query.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException e)
            {
                // Reports through the same context, which may still be null if the failure
                // happened during validation.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Aplicativo.RenoveMobile);
                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.RenoveMobile);
                return InternalServerError(ex);
            }
        }
    }


}
