/*
 * Deletes project risks by code, singly or for a list, finding each one and running its deletion
 * validation before removing it; changes are saved only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ExcluirProjetosRiscos
    {
        private DataBaseEntities _db;

        public ExcluirProjetosRiscos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Regras para exclusão de dados:
        /// crm_TAB_ProjetosRiscos.Cod.CodProjetosRiscos.Exclui.X
        /// </summary>
        public void Excluir(int codProjetosRiscos, bool persisteEntidade = true)
        {
            var modelProjetosRiscos = _db.crm_TAB_ProjetosRiscos.Find(codProjetosRiscos);
            if (modelProjetosRiscos == null)
                throw new RegraDeNegocioException("Risco não foi encontrado para realizar a exclusão.");
            modelProjetosRiscos.Validar(Util.TipoDeValidacao.Exclusao, _db);
            _db.crm_TAB_ProjetosRiscos.Remove(modelProjetosRiscos);
            // With false, the removal only marks the entity in the shared context; the caller's
            // later SaveChanges writes it.
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// An empty list removes nothing but still calls SaveChanges when the flag is true.
        /// </summary>
        public void Excluir(List<int> codProjetosRiscos, bool persisteEntidade = true)
        {
            foreach (var item in codProjetosRiscos)
            {
                Excluir(item, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
