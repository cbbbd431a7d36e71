/*
 * Serves a GET endpoint that returns available stock per product, company and lot grade to mobile
 * clients. It first validates the request, then picks the companies from a configured list or from
 * the user's permissions. Next it joins the product table with the availability query and, when a
 * setting is on, limits rows to the seller's product groups. Finally it runs the query and maps
 * the rows to DTOs. Failures are reported to the portal and returned as 400 for business-rule
 * errors and 500 for anything else.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Net.Http;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class ProdutosEstoquesMobileController : ApiController
    {
        [HttpGet]
        [Route("ProdutosEstoquesDisponivelGradesMobile")]
        public IHttpActionResult GetEstoqueDisponivelGrade()
        {
            // Declared outside the try so both catch blocks can pass it to error reporting; it is
            // still null if validation fails.
            DataBaseEntities db = null;
            try
            {
                // A rejected request throws here, before any database context is created.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                List<int> codsEmpresas;
                // An empty setting falls back to the permission query; otherwise a value like
                // "1,3" becomes [1, 3], and a non-numeric entry makes int.Parse throw, ending in a
                // 500.
                if (string.IsNullOrEmpty(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile))
                    codsEmpresas = new RegrasDeNegocio.Usuario.Permissao(db).QueryEmpresas(0).ToList();
                else
                    codsEmpresas = Array.ConvertAll(db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile.Split(','), int.Parse).ToList();

                var authEstoqueDisponivel = new EstoqueDisponivel(db).asConsultaPorLoteGrade().Query(codsEmpresas);

                // The inner join keeps only products that have an availability row. Only active
                // products remain, and the three fixed codes are always excluded.
                var estoqueDisponivel = db.TAB_Produtos
                    .Join(authEstoqueDisponivel,
                    p => p.Cod,
                    disp => disp.CodProdutos,
                    (p, disp) => new
                    {
                        p = p,
                        disp = disp
                    })
                    .Where(p => p.p.Ativo == true &&
                        p.p.Cod != 777777 &&
                        p.p.Cod != 888888 &&
                        p.p.Cod != 999999)
                    .Select(p => new
                    {
                        CodProdutos = p.p.Cod,
                        CodEmpresas = (int?)p.disp.CodEmpresas ?? 0,
                        CodProdutosGrupos = p.p.CodProdutosGrupos,
                        EstoqueDisponivel = (decimal?)p.disp.Saldo ?? 0,
                        Grade = p.disp.LoteGrade
                    });

                // DefaultIfEmpty makes this a left join with the kit table. A row stays if its
                // group belongs to the logged-in employee or the product appears in the kit table.
                if (db.ConfGeral.UsarControleVendedorGrupos.Bool())
                {
                    var codFuncionario = db.UsuarioAtivo.CodFuncionarios;

                    estoqueDisponivel = estoqueDisponivel
                        .SelectMany(p => db.TAB_ProdutosKit.Where(x => x.CodProdutos == p.CodProdutos).DefaultIfEmpty(), (p, prodKit) => new { p, prodKit })
                        .Where(pk => (
                            db.TAB_FuncionariosProdutosGrupos.Where(f => f.CodFuncionarios == codFuncionario).Select(f => f.CodProdutosGrupos).Contains(pk.p.CodProdutosGrupos) ||
                            pk.p.CodProdutos == pk.prodKit.CodProdutos
                            ))
                        .Select(pk => pk.p);
                }

                // The composed query runs against the database only at this point.
                var query = estoqueDisponivel
                    .AsNoTracking()
                    .ToList();

                List<ProdutoEstoqueDisponivelGrade> result = new List<ProdutoEstoqueDisponivelGrade>();

                foreach (var item in query)
                {
                    // Stock is converted from decimal to double for the mobile DTO.
                    result.Add(new ProdutoEstoqueDisponivelGrade
                    {
                        CodProduto = item.CodProdutos,
                        CodEmpresa = item.CodEmpresas,
                        EstoqueDisponivel = (double)item.EstoqueDisponivel,
                        Grade = item.Grade
                    });
                }

                return Ok(result);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.Entradas);
                // Business-rule exceptions become a 400 with the formatted message.
                return BadRequest(ErrosAPI.MontaRetorno(e)
                );
            }
            catch (Exception e)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.Entradas);
                return InternalServerError(e);
            }
        }
    }
}
