/*
 * Serves the city list to the mobile API as JSON, optionally only the cities changed after a given
 * sync date. The parameterless Get forwards to the string overload, which checks the request,
 * parses the date, builds an Entity Framework projection, filters it by date and runs it inside
 * the context's using block. Any exception becomes a 500 response.
 */
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.MensagemException;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers
{
    public class CidadesController : ApiController
    {
        public IHttpActionResult Get()
        {
            // Passes the earliest possible date as text, so the date filter below is skipped
            // whenever that text parses back to DateTime.MinValue or to null.
            return Get(DateTime.MinValue.ToString());
        }

        public IHttpActionResult Get([FromUri]string dataUltimaSincronizacao)
        {
            try
            {
                // Runs before any database access, and any exception it throws ends in the 500
                // responses below.
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.Mobile);

                DateTime? dataUltimaSync = ConversorHelper.Data_Null(dataUltimaSincronizacao);

                using (var context = new Repositorio.DataBaseEntities())
                {
                    // The query is only composed here; nothing runs until ToList. A null
                    // CodCidadeIBGE is sent as 0.
                    IQueryable<Cidade> query = context.TAB_Cidades.Select(cid => new Cidade
                    {
                        Cod = cid.Cod,
                        Descricao = cid.Descricao,
                        UF = cid.Estado,
                        DataUltimaAlteracao = cid.DataUltimaAlteracao,
                        CodCidadeIBGE = cid.CodCidadeIBGE ?? 0
                    });

                    // The comparison is strict, so a city changed exactly at the sync moment is
                    // left out, and a city with no DataUltimaAlteracao is never sent once a date
                    // is given.
                    if (dataUltimaSync.HasValue && dataUltimaSync.Value > DateTime.MinValue)
                        query = query.Where(c => c.DataUltimaAlteracao.HasValue && c.DataUltimaAlteracao.Value > dataUltimaSync.Value);

                    // ToList must run inside the using block, because the context is disposed at
                    // its end.
                    return this.Ok(query.ToList());
                }
            }
            catch (RegraDeNegocioException e)
            {
                return this.InternalServerError(e);
            }
            catch (Exception e)
            {
                return this.InternalServerError(e);
            }
        }
    }
}
