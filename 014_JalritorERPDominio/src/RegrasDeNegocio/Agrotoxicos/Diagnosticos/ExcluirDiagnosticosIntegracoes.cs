/*
 * Removes integration rows, either one by code or a list of codes. Each row is found, validated
 * and marked removed; persisteEntidade decides whether to save at once or leave it to a caller
 * sharing the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class ExcluirDiagnosticosIntegracoes
    {
        private DataBaseEntities _db;

        public ExcluirDiagnosticosIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// An unknown code throws RegraDeNegocioException before anything is removed.
        /// </summary>
        public void Excluir(int codDiagnosticosIntegracoes, bool persisteEntidade = true)
        {
            var diagnosticosIntegracoes = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Find(codDiagnosticosIntegracoes);

            if (diagnosticosIntegracoes == null)
                throw new RegraDeNegocioException("Integração estadual não foi encontrada para realizar a exclusão.");

            diagnosticosIntegracoes.Validar(TipoDeValidacao.Excluir, _db);

            _db.agrotoxico_TAB_DiagnosticosIntegracoes.Remove(diagnosticosIntegracoes);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each item is removed with saving off, then one SaveChanges covers the batch. An empty
        /// list removes nothing but still saves when persisteEntidade is true.
        /// </summary>
        public void Excluir(List<int> listCodDiagnosticosIntegracoes, bool persisteEntidade = true)
        {
            foreach (var cod in listCodDiagnosticosIntegracoes)
            {
                Excluir(cod, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
