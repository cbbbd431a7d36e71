/*
 * Lists the tag-to-component mappings of one message-sending routine as a deferred query. The rows
 * are filtered by the parent routine code and projected into the same view model that the routine
 * save code maps back to entities.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem
{
    public class ConsultarDePara
    {
        private readonly DataBaseEntities _db;

        public ConsultarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_RotinasAutomaticasEnvioMensagensDePara> Consultar(int codRotinasAutomaticasEnvioMensagens)
        {
            var envioMensagensDePara = _db.TAB_RotinasAutomaticasEnvioMensagensDePara.AsQueryable();

            // Keeps only rows whose parent routine code matches. An unknown code yields an empty
            // query, not an error.
            envioMensagensDePara = envioMensagensDePara.Where(x => x.CodRotinasAutomaticasEnvioMensagens == codRotinasAutomaticasEnvioMensagens);

            // NomeTag is not filled here; the view model computes it from ValorTag each time it is
            // read.
            return envioMensagensDePara.Select(d => new MV_RotinasAutomaticasEnvioMensagensDePara()
            {
                Cod = d.Cod,
                CodTemplatesComponentes = d.CodTemplatesMensagensComponentes,
                NomeComponenteTemplate = d.NomeComponente,
                ValorTag = d.ValorTag
            });
        }
    }
}
