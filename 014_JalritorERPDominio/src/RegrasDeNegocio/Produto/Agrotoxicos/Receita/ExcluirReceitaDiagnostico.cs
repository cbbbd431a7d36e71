/*
 * Removes prescription diagnostic rows, either one by key after a delete validation, or every
 * entry returned by PesquisarItensPendentesUsuario.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class ExcluirReceitaDiagnostico
    {
        private DataBaseEntities _db;

        public ExcluirReceitaDiagnostico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// An unknown cod throws. Validar runs before Remove, so a rejected deletion queues
        /// nothing.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade = true)
        {
            var agrotoxico_TAB_ReceitaDiagnosticos = _db.agrotoxico_TAB_ReceitaDiagnosticos.Find(cod);
            if (agrotoxico_TAB_ReceitaDiagnosticos == null)
                throw new RegraDeNegocioException("Diagnóstico não foi encontrado para realizar a exclusão.");

            agrotoxico_TAB_ReceitaDiagnosticos.Validar(TipoDeValidacao.Delete, _db);

            _db.agrotoxico_TAB_ReceitaDiagnosticos.Remove(agrotoxico_TAB_ReceitaDiagnosticos);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// The search receives this same context, so its results can be removed here directly. A
        /// null result returns early without saving, even when persisteEntidade is true.
        /// </summary>
        public void ExcluirItensTemporarios(bool persisteEntidade = true)
        {
            var listPendentes = new PesquisarReceitaDiagnosticos(_db).PesquisarItensPendentesUsuario();

            if (listPendentes == null)
                return;

            _db.agrotoxico_TAB_ReceitaDiagnosticos.RemoveRange(listPendentes);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
