/*
 * Serves the mobile app's visit sync: it checks the request as a mobile API call, then builds one
 * lazily composed Entity Framework query over client visits. The query keeps scheduled visits and
 * recent realized ones, joins client data and computes per-visit access, location and images. It
 * then narrows the rows by the user's employee permission and by the last sync date, runs the
 * query and fills image paths in memory. Business-rule errors become 400 responses and any other
 * exception a 500.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class VisitasMobileController : ApiController
    {
        /// <summary>
        /// diasPermanencia sets how many days back realized visits stay visible, while scheduled
        /// visits are returned whatever their date.
        /// </summary>
        [HttpGet, Route("v3/VisitasMobile")]
        public IHttpActionResult GetVisitas_V3([FromUri] string dataUltimaSincronizacao, int diasPermanencia)
        {
            try
            {
                // This runs inside the try, so any exception it throws is answered by the catch
                // blocks below.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var db = new DataBaseEntities();
                var data = dataUltimaSincronizacao.DateNull();
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
                var codFuncionarioAtivo = db.UsuarioAtivo.CodFuncionarios;
                // With diasPermanencia = 30 the cutoff is now minus 30 days, so a realized visit
                // dated 31 days ago is dropped.
                var dataDiasPermanencia = DateTime.Now.AddDays(-diasPermanencia);

                // The client is joined as a left join, so visits without a client are kept and
                // their client fields come back as empty strings. Visits whose client is inactive
                // are excluded.
                var query = from v in db.TAB_ClientesVisitas
                            from c in db.TAB_Clientes.Where(x => v.CodClientes == (int?)x.Cod).DefaultIfEmpty()
                            where (c == null || c.Ativo == true) && ((v.Status == StatusVisita.Realizada && v.DataVisita > dataDiasPermanencia) || v.Status == StatusVisita.Agendada)
                            select new ApiControllers.Mobile.Entidades.Visita
                            {
                                // PossuiAcesso is true only when the visit belongs to the
                                // logged-in employee and one of these holds: it has no client,
                                // that client's CodVendedores is the employee, or a
                                // TAB_ClientesFuncionarios row links the employee to the client.
                                Cod = v.Cod,
                                CodCidades = v.CodCidades ?? 0,
                                CodClientes = v.CodClientes ?? 0,
                                CodClientesCanal = v.CodClientesCanal ?? 0,
                                CodCulturas = v.CodCulturas ?? 0,
                                CodClientesVisitasTipos = v.CodClientesVisitasTipos,
                                CodFuncionario = v.CodFuncionarios,
                                Data = v.DataAgendamento,
                                DataLancamento = v.DataCriacao,
                                DataVisita = v.DataVisita,
                                Endereco = v.Endereco,
                                KmFinal = v.KmFinal ?? 0,
                                KmInicial = v.KmInicial ?? 0,
                                ObjetivoVisita = v.Objetivo,
                                Observacoes = v.Observacoes,
                                Telefone = v.Telefone,
                                Status = v.Status,
                                Situacao = v.Situacao == "C" ? SituacaoVisita.Cancelada : SituacaoVisita.Normal,
                                MotivoCancelamento = v.MotivoCancelamento,
                                DataUltimaAlteracao = v.DataUltimaAlteracao,
                                PossuiAcesso = (int?)v.CodFuncionarios == codFuncionarioAtivo && (v.CodClientes == null || v.TAB_Clientes.CodVendedores == codFuncionarioAtivo || db.TAB_ClientesFuncionarios.Where(f => f.CodFuncionarios == codFuncionarioAtivo && f.CodClientes == v.CodClientes).Select(f => f.Cod).Any()),
                                CheckIn = v.DataCheckIn,
                                CheckOut = v.DataCheckOut,
                                DescricaoCliente = v.DescricaoCliente,
                                DescricaoClienteConsulta = c == null ? "" : c.Descricao,
                                NomeFantasiaClienteConsulta = c == null ? "" : c.NomeFantasia,
                                CPFCNPJClienteConsulta = c == null ? "" : ((c.TipoPessoa ?? false) ? c.CNPJ : c.CPF),
                                Rastreamento = db.TAB_UsuariosRastreamento.Where(ur => (int?)ur.Cod == v.CodUsuariosRastreamento).Select(ur => new TrackingPoint { Data = ur.Data, Latitude = (double)ur.Latitude, Longitude = (double)ur.Longitude }).FirstOrDefault(),
                                Imagens = v.TAB_ClientesVisitasImagens.Select(im => new VisitaImagem { Cod = im.Cod, CodVisita = im.CodClientesVisitas, Legenda = im.Legenda, NomeArquivo = im.NomeArquivo, Latitude = (double?)im.Latitude, Longitude = (double?)im.Longitude, DataRegistro = im.DataRegistro }).ToList(),
                            };

                // These filters add to the still-unexecuted query. For any other permission value,
                // visits of every employee stay in the result.
                switch (permissaoFuncionarios.PermiteVisualizarRegistros)
                {
                    case PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados:
                        query = query.Where(v => permissaoFuncionarios.QueryFuncionarios.Contains(v.CodFuncionario));
                        break;
                    case PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios:
                        query = query.Where(v => !permissaoFuncionarios.QueryFuncionarios.Contains(v.CodFuncionario));
                        break;
                    default:
                        break;
                }

                // A date with no value or equal to DateTime.MinValue means a full sync. Otherwise
                // only visits changed strictly after that instant are sent.
                if (data.HasValue && data.Value > DateTime.MinValue)
                {
                    query = query.Where(v => v.DataUltimaAlteracao > data);
                }

                // The SQL runs here, after all filters are attached. AsNoTracking is used because
                // the results are only read and serialized.
                var list = query.AsNoTracking().ToList();

                // The relative image path is built from the visit code and file name after
                // materialization, in memory, rather than inside the database query.
                foreach (var im in list.SelectMany(x => x.Imagens))
                    im.Source = string.Format("Imagens/ClientesVisitas/{0}/{1}", im.CodVisita, im.NomeArquivo);

                return Ok(list);
            }
            catch (RegraDeNegocioException ex)
            {
                // A business-rule failure is returned to the app as a 400 with the formatted
                // error.
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
    }
}
