/*
 * Builds a read-only query over the components of one message template and projects each row into
 * an MV_ComponenteTemplate. Nothing reaches the database until the caller enumerates the returned
 * IQueryable. A template code of zero or less returns null instead of a query.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes
{
    public class ConsultarComponentes
    {
        private readonly DataBaseEntities _db;
        public ConsultarComponentes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        public IQueryable<MV_ComponenteTemplate> Consultar(int codTemplates)
        {
            if (codTemplates <= 0)
                return null;

            // AsNoTracking keeps the projected rows out of the change tracker.
            // CodTemplatesMensagens is not projected, so it stays 0 on every result.
            var comp = _db.TAB_TemplateMensagensComponentes.AsNoTracking().AsQueryable()
                .Where(x => x.CodTemplatesMensagens == codTemplates)
                .Select(x => new MV_ComponenteTemplate()
                {
                    Cod = x.Cod,
                    Nome = x.Nome,
                    Valor = x.Valor,
                    TipoComponente = x.TipoComponente,
                });


            return comp;
        }
    }
}
