using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos
{
    /// <summary>
    /// Classe responsável por excluir uma Tipo de Aplicação de Agrotóxico.
    /// </summary>
    public class ExcluirTiposAplicacaoAgrotoxicos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public ExcluirTiposAplicacaoAgrotoxicos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Realiza a exclusão do Tipo de Aplicação de Agrotóxico informado.
        /// </summary>
        /// <param name="cod"></param>
        /// <exception cref="RegraDeNegocioException"></exception>
        public void Excluir(int cod)
        {
            // Throws a business error when the code does not exist, so removal is never attempted
            // on null.
            var tipoAplicacaoAgrotoxico = _db.TAB_TiposAplicacaoAgrotoxicos.Find(cod);

            if (tipoAplicacaoAgrotoxico == null)
                throw new RegraDeNegocioException("Tipo de Aplicações Agrotóxico não encontrado.");

            // Validation for deletion runs before Remove, so a rejected deletion leaves the
            // context unchanged.
            tipoAplicacaoAgrotoxico.Validar(TipoDeValidacao.Delecao, _db);

            _db.TAB_TiposAplicacaoAgrotoxicos.Remove(tipoAplicacaoAgrotoxico);
            _db.SaveChanges();
        }
    }
}
