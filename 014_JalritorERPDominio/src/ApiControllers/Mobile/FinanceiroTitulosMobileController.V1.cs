/*
 * Serves a mobile GET endpoint that returns receivable financial titles for customer records as a
 * flat list. After the request is validated, one query is built step by step. The last-sync date
 * decides between changed titles and all open ones. A configuration setting plus the user's
 * employee permission can then keep or drop titles by seller or by the employees linked to the
 * customer. The query runs once at the end, and any exception is reported to the portal and turned
 * into a 400 or 500 response.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System;
using System.Web.Http;
using System.Net.Http;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data;
using Evvavex.Util;
using System.Linq;
using Telerik.Web.UI;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using LinqKit;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class FinanceiroTitulosMobileController : ApiController
    {
        [System.Web.Http.Route("FinanceiroTitulosMobile")]
        public IHttpActionResult Get_V1(
            [FromUri]string dataUltimaSincronizacao
        )
        {
            IHttpActionResult RetornoAPI;
            DataBaseEntities db = null;
            try
            {
                // This runs before the context is created, so if it throws, db is still null when
                // the catch blocks pass it to EnviarErroPortal.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();
                // Computed once here and read by both seller filters below.
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                // Only type "R" titles whose company, seller and customer are all set, and whose
                // customer has Cliente true. These HasValue checks make the .Value reads in the
                // projection safe to translate.
                var consulta = from t in db.TAB_FinanceiroTitulos
                               join c in db.TAB_Clientes on t.CodClientes equals c.Cod
                               where t.Tipo == "R" &&
                                     t.CodEmpresas.HasValue &&
                                     t.CodVendedores.HasValue &&
                                     t.CodClientes.HasValue &&
                                     c.Cliente == true
                               select new Entidades.FinanceiroTitulo
                               {
                                   // Nulls become defaults. A null ValorPago counts as 0 and a
                                   // null Valor gives Saldo 0; for example, Valor 100 and
                                   // ValorPago 40 give 60.
                                   Cod = t.Cod,
                                   CodFuncionario = t.CodVendedores.Value,
                                   CodCliente = t.CodClientes.Value,
                                   CodEmpresa = t.CodEmpresas.Value,
                                   Numero = t.Numero,
                                   Sequencia = t.Sequencia ?? 0,
                                   DataEmissao = t.DataEmissao ?? DateTime.MinValue,
                                   DataVencimento = t.DataProgramacao ?? DateTime.MinValue,
                                   DataPagamento = t.DataPagamento,
                                   Saldo = (t.Valor - (t.ValorPago ?? 0)) ?? 0
                               };

                DateTime? ultimaSincronizacao = dataUltimaSincronizacao.DateNull();
                // With no usable date, or one not later than DateTime.MinValue, the else branch
                // applies and the call acts as a first full sync.
                if (ultimaSincronizacao.HasValue && ultimaSincronizacao > DateTime.MinValue)
                {
                    // Moves the cutoff back one day. A last sync on 10 March gives a cutoff of 9
                    // March, so titles paid or given payment records on the day before the sync
                    // are sent again.
                    ultimaSincronizacao = ultimaSincronizacao.Value.AddDays(-1);
                    // The left join yields one row per payment record, or one for a title with
                    // none; Distinct below sends each title once.
                    consulta = from t in consulta
                               join tp in db.TAB_FinanceiroTitulosPagamentos on t.Cod equals tp.CodFinanceiroTitulos into pagamentos
                               from tp in pagamentos.DefaultIfEmpty()
                               where (t.DataPagamento.HasValue && t.DataPagamento > ultimaSincronizacao)
                                     || (tp.DataCriacao.HasValue && tp.DataCriacao.Value > ultimaSincronizacao)
                                     || (t.Saldo > 0 && db.TAB_FinanceiroTitulosPagamentos.Where(p => p.CodFinanceiroTitulos == t.Cod && p.DataCriacao > ultimaSincronizacao).Select(p => p.Cod).Any())
                               select t;
                }
                else
                {
                    // A first sync sends only titles with an open balance; fully paid titles are
                    // left out.
                    consulta = from t in consulta
                               where t.Saldo > 0
                               select t;
                }

                // Both filters apply only when the configuration asks to filter by the sellers the
                // user can access; any other setting or permission leaves the query unfiltered by
                // seller.
                if (db.ConfGeral.TipoFiltroTitulosVendedoresMobile == TipoFiltroVendedoresMobile.DeVendedoresQueUsuarioTemAcesso
                    &&
                    permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados
                    )
                {
                    // Keeps a title if its seller is a permitted employee, or if its customer is
                    // linked to a permitted employee in TAB_ClientesFuncionarios. A link with a
                    // null employee code is compared as 0.
                    consulta = from t in consulta
                               where (permissaoFuncionarios.QueryFuncionarios.Contains(t.CodFuncionario))
                                     || (from f in db.TAB_ClientesFuncionarios where permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == t.CodCliente select f.Cod).Any()
                               select t;
                }
                else if (db.ConfGeral.TipoFiltroTitulosVendedoresMobile == TipoFiltroVendedoresMobile.DeVendedoresQueUsuarioTemAcesso
                    &&
                    permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios
                    )
                {

                    // The blocking case is the inverse. A title is dropped if its seller is
                    // blocked, or if its customer is linked to any blocked employee.
                    consulta = from t in consulta
                               where (!permissaoFuncionarios.QueryFuncionarios.Contains(t.CodFuncionario))
                                     && (!(from f in db.TAB_ClientesFuncionarios where permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == t.CodCliente select f.Cod).Any())
                               select t;
                }

                // The whole query runs here. Distinct removes the duplicate rows that the payment
                // join creates for titles with several payments.
                RetornoAPI = Ok(consulta.AsNoTracking().Distinct().ToList());

            }
            catch (RegraDeNegocioException erro)
            {
                // Business-rule errors are reported, then returned as 400 with the body built by
                // ErrosAPI.
                new ApplicationError().EnviarErroPortal(db, erro.Message, erro.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ExecutavelMobile);
                RetornoAPI = BadRequest(ErrosAPI.MontaRetorno(erro));
            }
            catch (Exception erro)
            {
                // Any other error is reported the same way and returned as 500.
                new ApplicationError().EnviarErroPortal(db, erro.Message, erro.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ExecutavelMobile);
                RetornoAPI = InternalServerError(erro);
            }

            return RetornoAPI;
        }

    }
}
