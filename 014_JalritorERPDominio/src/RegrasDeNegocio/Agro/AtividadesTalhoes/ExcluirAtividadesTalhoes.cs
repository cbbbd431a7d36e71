/*
 * Deletes activity–plot link rows by key, either one at a time or as a batch. Each row is
 * validated with TipoDeValidacao.Excluir before it is removed from the context. Saving can be
 * deferred so the caller commits the deletion together with other changes on the same context.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes
{
    public class ExcluirAtividadesTalhoes
    {
        DataBaseEntities _db;

        public ExcluirAtividadesTalhoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Throws RegraDeNegocioException when no row has this key. Validar runs before Remove, so
        /// a row that fails validation is never marked for deletion. When persisteEntidade is
        /// false, the removal stays pending until someone calls SaveChanges.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade = true)
        {
            var atividadeTalhao = _db.agro_TAB_AtividadesTalhoes.Find(cod);

            if (atividadeTalhao == null)
                throw new RegraDeNegocioException("Não foi possível remover, Talhão da Atividade não foi encontrado.");

            atividadeTalhao.Validar(TipoDeValidacao.Excluir, _db);

            _db.agro_TAB_AtividadesTalhoes.Remove(atividadeTalhao);

            if (persisteEntidade)
                _db.SaveChanges();
        }
        /// <summary>
        /// Each key is removed with saving turned off, and a single SaveChanges follows. If one key
        /// is missing or fails validation, the exception stops the loop and the earlier removals
        /// stay pending and unsaved in the context.
        /// </summary>
        public void Excluir(List<int> codAtividadesTalhoes, bool persisteEntidade = true)
        {
            foreach (var cod in codAtividadesTalhoes)
            {
                Excluir(cod, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
