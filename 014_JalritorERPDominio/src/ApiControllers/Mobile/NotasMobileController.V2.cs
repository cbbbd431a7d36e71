/*
 * Serves a mobile GET that returns normal-situation notes of customers issued within the last
 * diasPermanencia days, each with its items and payment forms. The handler validates the request,
 * builds one projected query, narrows it by the employee visibility rule from Permissao, and
 * materializes it. A second query with the same date, customer and situation filter feeds
 * CarregaPagamentos, and the payments are attached to the notes in memory by note code. Errors are
 * sent to the portal with the same context before becoming a 400 or 500 response.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class NotasMobileController : ApiController
    {
        [Route("v2/NotasMobile")]
        public IHttpActionResult Get_V2([FromUri] int diasPermanencia = 0)
        {
            // Declared outside the try so both catch blocks can pass it to EnviarErroPortal; it is
            // still null if the failure happens before the context is created.
            DataBaseEntities db = null;
            try
            {
                // Runs before the parameter check, so anything it throws reaches the catch blocks
                // below.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                // The default 0 used when the parameter is omitted is rejected here, as is any
                // negative value.
                if (!(diasPermanencia > 0))
                    return BadRequest(string.Format("Dias de permanência dos dados não informado ou inválido ({0}). Informe um valor válido, maior que zero.", diasPermanencia));

                db = new DataBaseEntities();

                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                // The cutoff is today's date minus diasPermanencia days, computed in the query:
                // with 30, notes issued on or after the date thirty days back are kept.
                var query =
                    from n in db.TAB_Notas
                    join c in db.TAB_Clientes on n.CodClientes equals c.Cod
                    where
                        n.Situacao == Nota.SituacaoNormal &&
                        c.Cliente == true &&
                        n.DataEmissao >= DbFunctions.AddDays(DateTime.Today, -diasPermanencia)
                    select new Nota()
                    {
                        // A null vendor or accounting value becomes 0, so a note with no vendor
                        // has CodFuncionario 0 when the permission filters compare it against the
                        // employee list.
                        Cod = n.Cod,
                        CodCliente = c.Cod,
                        CodFuncionario = n.CodVendedor ?? 0,
                        Numero = n.NumeroNota,
                        DataEmissao = n.DataEmissao,
                        ValorTotal = n.ValorContabil ?? 0,
                        Itens =
                        (
                            from i in db.TAB_NotasItens
                            join prod in db.TAB_Produtos on i.CodProdutos equals prod.Cod
                            where
                                i.CodNotas == n.Cod
                            select new NotaItem()
                            {
                                // Effective unit price spreads the item's extra charges and
                                // discount over its quantity. Unit 10, quantity 4, freight 2, IPI
                                // 4, discount 2 gives (2 + 4 - 2 + 40) / 4 = 11. An item of zero
                                // quantity keeps its unit price.
                                Cod = i.Cod,
                                CodNota = n.Cod,
                                CodProduto = prod.Cod,
                                Quantidade = i.QuantidadeLiquida,
                                CodPedido = i.CodPedidos ?? 0,
                                ValorUnitario = i.QuantidadeLiquida == 0 ? (i.ValorUnitario ?? 0) : (
                                    ((i.ValorDespesas ?? 0) +
                                    (i.ValorFrete ?? 0) +
                                    (i.ValorSubstituicaoTributaria ?? 0) +
                                    (i.ValorFCPST ?? 0) +
                                    (i.ValorIPI ?? 0) +
                                    (i.ValorAcrescimo ?? 0) -
                                    (i.ValorDesconto ?? 0) +
                                    ((i.ValorUnitario ?? 0) * i.QuantidadeLiquida)) / i.QuantidadeLiquida
                                ),
                            }
                        ).ToList(),
                        CodNaturezaOperacao = n.CodNaturezaOperacao
                    }
                ;

                // DeFuncionariosHabilitados keeps a note whose vendor is in QueryFuncionarios or
                // whose customer is linked to such an employee in TAB_ClientesFuncionarios.
                // BloquearFuncionarios keeps only notes where neither holds. Any other value
                // leaves the query unfiltered.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    query = query.Where(n => permissaoFuncionarios.QueryFuncionarios.Contains(n.CodFuncionario) || db.TAB_ClientesFuncionarios.Where(f => permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == n.CodCliente).Select(f => f.Cod).Any());
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    query = query.Where(n => !permissaoFuncionarios.QueryFuncionarios.Contains(n.CodFuncionario) && !db.TAB_ClientesFuncionarios.Where(f => permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == n.CodCliente).Select(f => f.Cod).Any());

                // The item subquery is part of this projection, so notes and their items come from
                // this single execution.
                var notas = query.AsNoTracking().ToList();

                // With no notes left, the payment query is skipped and an empty list is returned.
                if (notas.Count > 0)
                {
                    // This query has no permission filter, so it can return payments for notes the
                    // filter removed. Those payments match no note and are never attached.
                    var queryPagamentos =
                        from n in db.TAB_Notas
                        join c in db.TAB_Clientes on n.CodClientes equals c.Cod
                        where
                            n.Situacao == Nota.SituacaoNormal &&
                            c.Cliente == true &&
                            n.DataEmissao >= DbFunctions.AddDays(DateTime.Today, -diasPermanencia)
                        select n
                    ;

                    var queryExec = CarregaPagamentos(db, queryPagamentos);

                    var pagamentos = queryExec.AsNoTracking().ToList();

                    foreach (var nota in notas)
                    {
                        // Each note's payments are removed once attached, so later notes scan a
                        // shorter list.
                        var pagamentosNota = pagamentos.Where(x => x.CodNota == nota.Cod).ToList();

                        nota.FormasPagamento = pagamentosNota;

                        foreach (var pgto in pagamentosNota)
                            pagamentos.Remove(pgto);
                    }
                }

                return Ok(notas);
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule failures become a 400 whose body is built by
                // ErrosAPI.MontaRetorno.
                new Aplicacao.ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.ErpContabil);
                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                // Any other exception becomes a 500 carrying the exception.
                new Aplicacao.ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.ErpContabil);
                return InternalServerError(e);
            }
        }
    }
}
