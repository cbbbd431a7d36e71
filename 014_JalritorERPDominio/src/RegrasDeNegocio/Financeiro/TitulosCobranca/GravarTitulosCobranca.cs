using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca
{
    /// <summary>
    /// Records a collection note on a title (or, with Editar, changes the one under its Cod), the
    /// counterpart of ExcluirTitulosCobranca.
    /// </summary>
    public class GravarTitulosCobranca
    {
        private DataBaseEntities _db;

        public GravarTitulosCobranca(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false the note waits for the caller's SaveChanges.
        /// </summary>
        public TAB_FinanceiroTitulosCobranca Gravar(MV_TitulosCobranca mvCobranca, bool persisteEntidade = true)
        {
            TAB_FinanceiroTitulosCobranca cobranca;

            if (mvCobranca.Editar)
            {
                cobranca = _db.TAB_FinanceiroTitulosCobranca.Find(mvCobranca.Cod);
                if (cobranca == null)
                    throw new RegraDeNegocioException("A cobrança do título não foi encontrada. Realize a pesquisa novamente.");
            }
            else
            {
                cobranca = new TAB_FinanceiroTitulosCobranca();
                _db.TAB_FinanceiroTitulosCobranca.Add(cobranca);
            }

            cobranca.CodFinanceiroTitulos = mvCobranca.CodFinanceiroTitulos;
            cobranca.Data = mvCobranca.Data;
            cobranca.Texto = mvCobranca.Texto;
            cobranca.CodUsuariosCriacao = mvCobranca.CodUsuariosCriacao;

            if (persisteEntidade)
                _db.SaveChanges();

            return cobranca;
        }
    }
}
