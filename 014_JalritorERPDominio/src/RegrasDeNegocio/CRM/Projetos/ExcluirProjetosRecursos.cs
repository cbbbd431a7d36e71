/*
 * Deletes project resource rows by key, validating each before it is marked for removal in the
 * context and saving only when persisteEntidade is true. The list overload routes every key
 * through the single-key method with saving turned off, then saves once, so the batch is written
 * together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ExcluirProjetosRecursos
    {
        private DataBaseEntities _db;
        public ExcluirProjetosRecursos(DataBaseEntities db = null)

        {
            if (db != null)
                _db = db;

            else
                _db = new DataBaseEntities();

        }

        public void Excluir(int codProjetosRecursos, bool persisteEntidade = true)
        {

            Repositorio.ModelCRM.crm_TAB_ProjetosRecursos recursos = _db.crm_TAB_ProjetosRecursos.Find(codProjetosRecursos);

            // Find returns null for an unknown key; that case becomes a business-rule error naming
            // the missing resource.
            if (recursos == null)
                throw new RegraDeNegocioException("Recurso não foi encontrado para realizar a exclusão.");

            recursos.Validar(TipoDeValidacao.Excluir, _db);

            _db.crm_TAB_ProjetosRecursos.Remove(recursos);

            if (persisteEntidade)
                _db.SaveChanges();

        }

        public void Excluir(List<int> codProjetosRecursos, bool persisteEntidade = true)
        {

            foreach (var d in codProjetosRecursos)
            {
                Excluir(d, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();

        }

    }
}
