/*
 * Removes project agenda entries by code, one or a list, finding each and validating it for
 * deletion before removal. A false flag leaves the save to the caller, which lets a larger
 * deletion commit everything at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ExcluirProjetosAgenda
    {
        private DataBaseEntities _db;

        public ExcluirProjetosAgenda(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Regras para exclusão de dados:
        /// crm_TAB_ProjetosAgenda.Cod.CodProjetosAgenda.Exclui.X
        /// </summary>
        public void Excluir(int codProjetosAgenda, bool persisteEntidade = true)
        {
            var modelProjetosAgenda = _db.crm_TAB_ProjetosAgenda.Find(codProjetosAgenda);
            // An unknown code throws before anything is removed.
            if (modelProjetosAgenda == null)
                throw new RegraDeNegocioException("Agenda não foi encontrada para realizar a exclusão.");
            modelProjetosAgenda.Validar(Util.TipoDeValidacao.Exclusao, _db);
            _db.crm_TAB_ProjetosAgenda.Remove(modelProjetosAgenda);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codProjetosAgenda, bool persisteEntidade = true)
        {
            foreach (var item in codProjetosAgenda)
            {
                // Items are removed without saving; if, say, the third fails lookup or validation,
                // the first two stay pending in the context and nothing is written here.
                Excluir(item, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
