/*
 * Deletes every component row linked to a template code and saves them together in one SaveChanges
 * call.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes
{
    public class ExcluirComponentes
    {
        private readonly DataBaseEntities _db;

        public ExcluirComponentes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codTemplates)
        {
            var componentes = _db.TAB_TemplateMensagensComponentes.AsQueryable()
                            .Where(x => x.CodTemplatesMensagens == codTemplates);

            // Any runs its own query first. When no rows match, nothing is loaded and SaveChanges
            // is not called.
            if (componentes.Any())
            {
                _db.TAB_TemplateMensagensComponentes.RemoveRange(componentes.ToList());
                _db.SaveChanges();
            }
        }
    }
}
