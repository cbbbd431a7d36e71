/*
 * Deletes project member rows from the database context, one by key or many from a list, running
 * each entity's delete validation before removal. The list overload calls the single-key method
 * with saving off, so every removal is committed by one SaveChanges at the end, or left pending in
 * the shared context for the caller when persisteEntidade is false.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ExcluirProjetosMembros
    {
        private DataBaseEntities _db;
        public ExcluirProjetosMembros(DataBaseEntities db = null)

        {
            if (db != null)
                _db = db;

            else
                _db = new DataBaseEntities();

        }

        public void Excluir(int codProjetosMembros, bool persisteEntidade = true)
        {

            Repositorio.ModelCRM.crm_TAB_ProjetosMembros projetosMembros = _db.crm_TAB_ProjetosMembros.Find(codProjetosMembros);

            if (projetosMembros == null)
                throw new RegraDeNegocioException("Membro não foi encontrado para realizar a exclusão.");

            projetosMembros.Validar(TipoDeValidacao.Excluir, _db);

            _db.crm_TAB_ProjetosMembros.Remove(projetosMembros);

            if (persisteEntidade)
                _db.SaveChanges();

        }

        public void Excluir(List<int> codProjetosMembros, bool persisteEntidade = true)
        {

            foreach (var d in codProjetosMembros)
            {
                // Saving is deferred so a failure partway leaves the loop's removals unsaved.
                Excluir(d, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();

        }

    }
}
