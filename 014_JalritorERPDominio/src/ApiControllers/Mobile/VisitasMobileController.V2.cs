/*
 * Serves the mobile app's GET v2/VisitasMobile endpoint by returning visits with status Agendada
 * as Visita objects. It validates the request first, then builds one deferred query that joins
 * visits to their clients. It narrows that query by the active user's employee-visibility
 * permission and, optionally, by last-change date, and only then runs it. Business-rule exceptions
 * become 400 responses and any other exception becomes a 500.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
    using System;
    using System.Data.Entity;
    using System.Linq;
    using System.Transactions;
    using System.Web.Http;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor;
    using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
    using System.Web.Http.Results;
    using Hangfire;

    public partial class VisitasMobileController : ApiController
    {
        [HttpGet]
        [Route("v2/VisitasMobile")]
        public IHttpActionResult GetVisitas_V2([FromUri] string dataUltimaSincronizacao)
        {
            IHttpActionResult retorno;
            try
            {
                // Validation runs before the context is created, so a rejected request fails
                // before any database work.
                new Jalritor.ERP.Dominio.ApiControllers.ValidaRequisicaoApi().Validar(this.Request, ApiControllers.TipoAPI.Mobile);

                var db = new Repositorio.DataBaseEntities();
                // A null result, or DateTime.MinValue, later means a full sync with no date
                // filter.
                DateTime? data = Evvavex.Util.ConversorHelper.DateNull(dataUltimaSincronizacao);

                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                // The active user's employee code is read once here and used in the query's
                // PossuiAcesso check.
                var codFuncionarioAtivo = db.UsuarioAtivo.CodFuncionarios;

                // SelectMany with DefaultIfEmpty acts as a left join, so visits without a client
                // are kept, while visits whose client is inactive are dropped. Nullable codes map
                // to 0. PossuiAcesso is true only for the user's own visits that have no client,
                // or whose client's CodVendedores is the user, or that are linked to the user
                // through TAB_ClientesFuncionarios.
                var visitas = db.TAB_ClientesVisitas
                    .SelectMany(v => db.TAB_Clientes.Where(x => v.CodClientes == x.Cod).DefaultIfEmpty(), (v, c) => new { v, c })
                    .Where(h => h.v.Status == StatusVisita.Agendada && h.v.Situacao.Equals("N") && (h.c == null || h.c.Ativo == true))
                    .Select(x => new Visita()
                {

                    Cod = x.v.Cod,
                    CodCidades = (x.v.CodCidades ?? 0),
                    CodClientes = x.v.CodClientes ?? 0,
                    CodClientesCanal = (x.v.CodClientesCanal ?? 0),
                    CodCulturas = (x.v.CodCulturas ?? 0),
                    CodClientesVisitasTipos = x.v.CodClientesVisitasTipos,
                    CodFuncionario = x.v.CodFuncionarios,
                    Data = x.v.DataAgendamento,
                    DataLancamento = x.v.DataCriacao,
                    DataVisita = x.v.DataVisita,
                    Endereco = x.v.Endereco,
                    KmFinal = (x.v.KmFinal ?? 0),
                    KmInicial = (x.v.KmInicial ?? 0),
                    ObjetivoVisita = x.v.Objetivo,
                    Observacoes = x.v.Observacoes,
                    Telefone = x.v.Telefone, 
                    Status = x.v.Status,
                    DataUltimaAlteracao = (DateTime?)x.v.DataUltimaAlteracao,
                    PossuiAcesso = x.v.CodFuncionarios == codFuncionarioAtivo && (x.v.CodClientes == null || x.v.TAB_Clientes.CodVendedores == codFuncionarioAtivo || db.TAB_ClientesFuncionarios.Where(f => f.CodFuncionarios == codFuncionarioAtivo && f.CodClientes == x.v.CodClientes).Select(f => f.Cod).Any()),
                    
                    CheckIn = x.v.DataCheckIn,
                    CheckOut = x.v.DataCheckOut,
                    DescricaoCliente = x.v.DescricaoCliente,
                    Rastreamento = db.TAB_UsuariosRastreamento.Where(ur => ur.Cod == x.v.CodUsuariosRastreamento).Select(ur => new TrackingPoint() { Data = ur.Data, Latitude = (double)ur.Latitude, Longitude = (double)ur.Longitude }).FirstOrDefault(),

                });
                // Only these two permission modes filter by CodFuncionario. Any other mode leaves
                // every matching visit visible.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                {
                    visitas = visitas.Where(v => permissaoFuncionarios.QueryFuncionarios.Contains(v.CodFuncionario));
                }
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                {
                    visitas = visitas.Where(v => !permissaoFuncionarios.QueryFuncionarios.Contains(v.CodFuncionario));
                }
                // For example, if the last sync was at 10:00, only visits changed after 10:00 are
                // returned. A visit changed at exactly 10:00 is left out.
                if (data.HasValue && data != DateTime.MinValue)
                {
                    visitas = visitas.Where(v => v.DataUltimaAlteracao > data);
                }

                // The composed query reaches the database only here, in one round trip.
                retorno = Ok(visitas.AsNoTracking().ToList());
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                // Business-rule failures, including those from validation, return their formatted
                // message as a 400.
                retorno = BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                retorno = InternalServerError(ex);
            }
            return retorno;
        }
    }
}
