/*
 * Serves the mobile GET endpoint that returns the logged-in employee's scheduled visits,
 * optionally limited to those changed after the last sync date. It checks the request first, reads
 * the employee code from the active user, and builds one LINQ query that pairs visits with the
 * employee's clients, maps each row to a Visita with its tracking point and filters by date. The
 * query runs only at ToList. Business-rule errors become 400 responses and any other exception
 * becomes 500.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class VisitasMobileController : ApiController
    {
        /// <summary>
        /// Buscando as visitas do Funcionario logado
        /// </summary>
        /// <param name="dataUltimaSincronizacao">
        /// Ultima data de alteração de algum registro Visita. Caso a data não seja informada, são retornadas todas as visitas agendadas do Funcionario.
        /// </param>
        [HttpGet, Route("VisitasMobile")]
        public IHttpActionResult GetVisitas_V1([FromUri]string dataUltimaSincronizacao)
        {
            try
            {
                // Validation runs before any database work, so a rejected request never opens a
                // context or runs a query.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var data = ConversorHelper.DateNull(dataUltimaSincronizacao);

                var db = new DataBaseEntities();

                // With no employee code on the active user this is 0, so only rows whose employee
                // code is 0 can match.
                var codFuncionario = db.UsuarioAtivo.CodFuncionarios.GetValueOrDefault();

                // Each visit is paired with every client the employee sells to or is linked to
                // through TAB_ClientesFuncionarios. The Where below keeps only pairs whose visit
                // points at that client, so the result is a join that limits visits to the
                // employee's own clients.
                var query = db.TAB_ClientesVisitas
                    .SelectMany(visita => db.TAB_Clientes.Where(cli => cli.CodVendedores == codFuncionario || db.TAB_ClientesFuncionarios.Where(func => func.CodFuncionarios == codFuncionario && func.CodClientes == cli.Cod).Select(func => func.Cod).Count() > 0),
                            (visita, cliente) => new
                            {
                                visita,
                                cliente
                            })
                    .Where(visita => visita.visita.CodFuncionarios == codFuncionario && visita.visita.CodClientes == visita.cliente.Cod && visita.visita.Status == StatusVisita.Agendada && visita.visita.Situacao.Equals("N"));

                // Missing codes become 0 and missing odometer values become -1. Rastreamento is
                // the first tracking row matching the visit's tracking code, or null when there is
                // none.
                var resVisitas = query.Select(visita => new Visita
                {
                    Cod = visita.visita.Cod,
                    CodCidades = visita.visita.CodCidades ?? 0,
                    CodClientes = visita.visita.CodClientes ?? 0,
                    CodClientesCanal = visita.visita.CodClientesCanal ?? 0,
                    CodCulturas = visita.visita.CodCulturas ?? 0,
                    CodClientesVisitasTipos = visita.visita.CodClientesVisitasTipos,
                    Data = visita.visita.DataAgendamento,
                    DataLancamento = visita.visita.DataCriacao,
                    DataVisita = visita.visita.DataVisita,
                    Endereco = visita.visita.Endereco,
                    KmFinal = visita.visita.KmFinal ?? -1,
                    KmInicial = visita.visita.KmInicial ?? -1,
                    ObjetivoVisita = visita.visita.Objetivo,
                    Observacoes = visita.visita.Observacoes,
                    Telefone = visita.visita.Telefone,
                    Status = visita.visita.Status,
                    DataUltimaAlteracao = visita.visita.DataUltimaAlteracao,
                    Rastreamento = db.TAB_UsuariosRastreamento.Where(ur => ur.Cod == visita.visita.CodUsuariosRastreamento).Select(ur => new TrackingPoint
                    {
                        Data = ur.Data,
                        Latitude = (double)ur.Latitude,
                        Longitude = (double)ur.Longitude
                    }).FirstOrDefault(),
                });

                // The comparison is strict, so a visit changed exactly at the sync date is not
                // returned again.
                if (data != null && data > DateTime.MinValue)
                    resVisitas = resVisitas.Where(q => q.DataUltimaAlteracao > data);

                // Nothing has touched the database until this line, so the date filter is part of
                // the same query.
                return Ok(resVisitas.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures are turned into a 400 body by ErrosAPI.MontaRetorno.
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
    }
}
