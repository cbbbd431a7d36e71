using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using System.Web.Http.Description;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class FinanceiroTitulosMobileController : ApiController
    {
        [Route("v3/FinanceiroTitulosMobile")]
        public IHttpActionResult Get_V3([FromUri] string dataUltimaSincronizacao)
        {
            // Declared outside the try so both catch blocks can pass it. It is still null when
            // Validar throws.
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();

                var permissaoFuncionarios = new RegrasDeNegocio.Usuario.Permissao(db).PermissaoFuncionarios(true);

                var qContasPagar = InicializaQuery(db);
                var qContasReceber = InicializaQuery(db);

                if (db.UsuarioPermissoes.BloquearContasReceber == 0)
                {
                    // Only titles with company, salesperson and client set are kept. The inner
                    // join also drops titles whose client row is missing. Saldo is Valor less
                    // ValorPago, a null ValorPago counting as 0 and a null Valor giving 0.
                    qContasReceber = ConsultaTitulos(db, "R");
                }

                // Same projection as receivables, restricted to Tipo "P".
                if (db.UsuarioPermissoes.BloquearContasPagar == 0)
                {
                    qContasPagar = ConsultaTitulos(db, "P");
                }

                var qUnion = qContasReceber.Concat(qContasPagar);

                DateTime? ultimaSincronizacao = ConversorHelper.DateNull(dataUltimaSincronizacao);
                // A null or MinValue date falls back to returning open-balance titles only.
                if (ultimaSincronizacao != null && ultimaSincronizacao > DateTime.MinValue)
                {
                    // Widens the window by one day. A client that last synced at 14:00 on day N
                    // receives changes made after 14:00 on day N-1.
                    ultimaSincronizacao = ultimaSincronizacao.Value.AddDays(-1);
                    qUnion = qUnion.SelectMany(t => db.TAB_FinanceiroTitulosPagamentos.Where(p => p.CodFinanceiroTitulos == t.Cod).DefaultIfEmpty(),
                        (t, tp) => new {t, tp})
                        .Where(h =>
                            h.t.DataPagamento.HasValue && h.t.DataPagamento > ultimaSincronizacao ||
                            (h.tp.DataCriacao.HasValue && h.tp.DataCriacao.Value > ultimaSincronizacao) ||
                            h.t.Saldo > 0 && (h.t.DataAlteracao > ultimaSincronizacao || h.t.DataCriacao > ultimaSincronizacao) ||
                            h.t.Saldo > 0 && db.TAB_FinanceiroTitulosPagamentos.Where(p => p.CodFinanceiroTitulos == h.t.Cod && p.DataCriacao > ultimaSincronizacao).Select(p => p.Cod).Any()
                        )
                        .Select(h => h.t);
                }
                else
                {
                    // Se não for enviado o parâmetro ultimaSincronizacao, filtra somente os títulos que tem saldo a pagar
                    qUnion = qUnion.Where(t => t.Saldo > 0);
                }

                // Salesperson access is enforced only under this setting. Otherwise titles of
                // every salesperson are returned.
                if (db.ConfGeral.TipoFiltroTitulosVendedoresMobile.GetValueOrDefault() == TipoFiltroVendedoresMobile.DeVendedoresQueUsuarioTemAcesso)
                {
                    // Other PermiteVisualizarRegistros values leave the query unfiltered.
                    if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                        qUnion = qUnion.Where(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionario));

                    else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                        qUnion = qUnion.Where(x => !permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionario));
                }
                // AsNoTracking skips change tracking because the rows are only serialized.
                return Ok(qUnion.AsNoTracking().Distinct().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.ERPMobile);

                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.ERPMobile);

                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// The titles' query holding no title, in the shape the receivables and payables queries
        /// give, so that a kind the user is blocked from still joins the other in one Concat.
        /// </summary>
        private IQueryable<FinanceiroTitulo> InicializaQuery(DataBaseEntities db)
        {
            return ConsultaTitulos(db, null);
        }

        /// <summary>
        /// The titles of the kind (R receivables, P payables) that have company, salesperson and
        /// client set; the inner join also drops titles whose client row is missing. Saldo is
        /// Valor less ValorPago, a null ValorPago counting as 0 and a null Valor giving 0. A null
        /// kind gives no title.
        /// </summary>
        private IQueryable<FinanceiroTitulo> ConsultaTitulos(DataBaseEntities db, string tipo)
        {
            return db.TAB_FinanceiroTitulos
                .Join(db.TAB_Clientes, t => t.CodClientes, c => c.Cod, (t, c) => new { t, c })
                .Where(h => tipo != null && h.t.Tipo == tipo && h.t.CodEmpresas != null && h.t.CodVendedores != null && h.t.CodClientes != null)
                .Select(h => new FinanceiroTitulo
                {
                    Cod = h.t.Cod,
                    CodFuncionario = h.t.CodVendedores.Value,
                    CodCliente = h.t.CodClientes.Value,
                    CodEmpresa = h.t.CodEmpresas.Value,
                    Numero = h.t.Numero,
                    Sequencia = (h.t.Sequencia ?? 0),
                    DataEmissao = (h.t.DataEmissao ?? DateTime.MinValue),
                    DataVencimento = (h.t.DataProgramacao ?? DateTime.MinValue),
                    DataPagamento = (h.t.DataPagamento),
                    Saldo = (h.t.Valor - (h.t.ValorPago ?? 0) ?? 0),
                    Tipo = h.t.Tipo,
                    CodNota = (h.t.CodNotas ?? 0),
                    DataCriacao = (h.t.DataCriacao),
                    DataAlteracao = (h.t.DataAlteracao)
                });
        }
    }
}
