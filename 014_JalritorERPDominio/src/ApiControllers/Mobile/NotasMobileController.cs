/*
 * Serves a GET endpoint that returns, for the logged-in user's employee, the notes issued within
 * the last given number of days, each with its item lines. After the request passes the mobile API
 * check, a single deferred LINQ to Entities query joins notes to clients and filters them by
 * situation, client flag, salesperson link and issue date. Each note is then projected into a Nota
 * with a nested list of NotaItem rows joined to products. Failures are sent to the portal error
 * log along with the context, then answered as 400 for business-rule exceptions or 500 for
 * anything else.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web;
using System.Web.Http;

using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class NotasMobileController : ApiController
    {
        [Route("NotasMobile")]
        public IHttpActionResult Get_V1([FromUri] int diasPermanencia = 0)
        {
            // Declared outside the try so both catch blocks can pass it to the error log; it is
            // still null there if the validation step throws.
            DataBaseEntities db = null;

            try
            {
                // Runs before any database access, so an exception thrown here reaches the catch
                // blocks with db still null.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                // Zero is also the default when the query string omits the parameter, so a missing
                // value and a non-positive value both get this 400.
                if (diasPermanencia <= 0)
                {
                    return BadRequest("Dias de permanência dos dados não informado ou inválido. Informe um valor válido, maior que zero.");
                }

                db = new DataBaseEntities();

                // A user with no employee link becomes 0. That value then matches clients whose
                // CodVendedores is null or 0, because of the ?? 0 in the filter below.
                var codFuncionario = db.UsuarioAtivo.CodFuncionarios ?? 0;

                // Nothing runs yet. The date filter moves the cutoff back from today's midnight.
                // For example, with 30 days the cutoff is today minus 30 days, and notes issued on
                // or after it are kept.
                var consultaNotasAutorizadas = db.TAB_Notas.Join(
                    db.TAB_Clientes,
                    nt => nt.CodClientes,
                    cli => cli.Cod,
                    (nt, cli) => new { nt, cli })
                    .Where(cj =>
                        // Notas que estão com status Autorizado
                        cj.nt.Situacao == "N"
                        && cj.cli.Cliente == true

                        // Clientes em que o funcionario é o vendedor
                        && ((cj.cli.CodVendedores ?? 0) == codFuncionario
                            || db.TAB_ClientesFuncionarios.Where(fc => (fc.CodFuncionarios == (int?)codFuncionario && fc.CodClientes == cj.cli.Cod)).Select(fc => fc.Cod).Any())

                        // Notas com data de emissão, de acordo com a quantidade de dias para sincronização
                        && DbFunctions.AddDays((DateTime?)DateTime.Today, (int)-diasPermanencia) <= cj.nt.DataEmissao);

                // Unit value spreads item charges over the quantity: (charges − discount + unit
                // price × quantity) / quantity. E.g. price 10, quantity 4, freight 2, discount 6
                // gives (2 − 6 + 40) / 4 = 9. An item of zero quantity keeps its unit price.
                var dados = consultaNotasAutorizadas.Select(cj => new Nota
                {
                    Cod = cj.nt.Cod,
                    CodCliente = cj.cli.Cod,
                    CodFuncionario = codFuncionario,
                    Numero = cj.nt.NumeroNota,
                    DataEmissao = cj.nt.DataEmissao,
                    ValorTotal = cj.nt.ValorContabil ?? 0,
                    CodNaturezaOperacao = cj.nt.CodNaturezaOperacao,

                    #region Itens
                    Itens = db.TAB_NotasItens.Join(
                        db.TAB_Produtos,
                        it => it.CodProdutos,
                        prod => prod.Cod,
                        (it, prod) => new { it, prod })
                        .Where(_cj => _cj.it.CodNotas == (int?)cj.nt.Cod)
                        .Select(_cj => new NotaItem
                        {
                            Cod = _cj.it.Cod,
                            CodNota = cj.nt.Cod,
                            CodProduto = _cj.prod.Cod,
                            Quantidade = _cj.it.QuantidadeLiquida,
                            CodPedido = _cj.it.CodPedidos ?? 0,
                            ValorUnitario = _cj.it.QuantidadeLiquida == 0 ? (_cj.it.ValorUnitario ?? 0) : (((((((_cj.it.ValorDespesas ?? 0) + (_cj.it.ValorFrete ?? 0))
                                + (_cj.it.ValorSubstituicaoTributaria ?? 0)) + (_cj.it.ValorFCPST ?? 0))
                                + (_cj.it.ValorIPI ?? 0)) + (_cj.it.ValorAcrescimo ?? 0))
                                - (_cj.it.ValorDesconto ?? 0)
                                + (_cj.it.ValorUnitario ?? 0) * _cj.it.QuantidadeLiquida)
                                / _cj.it.QuantidadeLiquida
                        }).ToList(),
                    #endregion
                    
                });

                // The query, including the nested item subqueries, executes here, and the results
                // are returned without change tracking.
                return Ok(dados.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule exceptions are logged to the portal before the reply is built.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.ERP_Mobile);
                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                // Any other exception is logged the same way and then returned as a 500 that
                // carries the exception.
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.ERP_Mobile);
                return InternalServerError(e);
            }
        }
    }
}
