/*
 * Deletes one application type by key. It loads the row, runs its delete validation against the
 * same context, removes it and saves at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class ExcluirTiposAplicacao
    {
        private DataBaseEntities _db;

        public ExcluirTiposAplicacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Método que realiza a exclusão de um tipo de aplicação
        /// </summary>
        /// <param name="cod">Chave primária da tabela</param>
        public void Excluir(int cod)
        {
            var agrotoxicoTipoAplicacao = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Find(cod);
            // Find returns null when no row has this key, for example when it was already deleted,
            // so the call stops with a business error.
            if (agrotoxicoTipoAplicacao == null)
                throw new RegraDeNegocioException("Tipo de Aplicações Agrotóxico não encontrado.");

            // Validation runs before Remove, so if it throws, nothing has been removed.
            agrotoxicoTipoAplicacao.Validar(TipoDeValidacao.Excluir, _db);

            _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Remove(agrotoxicoTipoAplicacao);
            // The save is immediate, so any other pending changes on a shared context are written
            // too.
            _db.SaveChanges();
        }
    }
}
