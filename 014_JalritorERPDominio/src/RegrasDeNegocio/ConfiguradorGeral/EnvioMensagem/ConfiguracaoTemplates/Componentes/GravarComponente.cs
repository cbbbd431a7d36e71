/*
 * Inserts template components through the context that is passed in or created. Gravar adds one
 * component and keeps its own CodTemplatesMensagens. GravarTodos maps a whole list onto one
 * template code and saves it with a single SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes
{
    public class GravarComponente
    {
        private readonly DataBaseEntities _db;

        public GravarComponente(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_ComponenteTemplate mvComponente)
        {
            var entComponente = mvComponente.MapearEntidade();

            _db.TAB_TemplateMensagensComponentes.Add(entComponente);
            _db.SaveChanges();
        }

        public void GravarTodos(List<MV_ComponenteTemplate> mvComponentes, int codTemplatesMensagens)
        {
            // The template code given here overrides each item's own CodTemplatesMensagens. An
            // empty list still reaches SaveChanges with nothing to insert.
            var entComponentes = mvComponentes.Select(x => x.MapearEntidade(codTemplatesMensagens)).ToList();

            _db.TAB_TemplateMensagensComponentes.AddRange(entComponentes);
            _db.SaveChanges();
        }
    }
}
