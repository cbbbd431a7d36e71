/*
 * Builds a query for the de-para template rows of one message-send configurator and turns each row
 * into an MV_DeParaEnvioMensagem. The result stays a deferred IQueryable, so the filter and the
 * projection run against the instance's context only when the caller enumerates it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara
{
    public class ConsultarDePara
    {
        private readonly DataBaseEntities _db;

        public ConsultarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_DeParaEnvioMensagem> Consultar(int codConfiguradorEnvioMensagem)
        {
            IQueryable<Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagemDeParaTemplate> deParaEnvioMensagem = _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.AsQueryable();

            // configurador
            deParaEnvioMensagem = deParaEnvioMensagem.Where(x => x.CodConfiguradorEnvioMensagem == codConfiguradorEnvioMensagem);

            // CodConfiguradorEnvioMensagem is not copied into the projection, so it stays 0 on
            // every returned item.
            return deParaEnvioMensagem.Select(d => new MV_DeParaEnvioMensagem
            {
                Cod = d.Cod,
                CodTemplatesComponentes = d.CodTemplatesMensagensComponentes,
                NomeComponenteTemplate = d.NomeComponente,
                Finalidade = d.Finalidade,
                ValorTag = d.ValorTag
            });
        }
    }
}
