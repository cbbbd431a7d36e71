/*
 * Loads a receipt by key from an optionally shared context and turns a missing row into a
 * RegraDeNegocioException instead of returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class PesquisarReceita
    {
        private DataBaseEntities _db;

        public PesquisarReceita(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisa o registro da receita
        /// </summary>
        /// <param name="cod">Código da receita </param>
        /// <returns>Entidade do banco recuperada</returns>
        public agrotoxico_TAB_Receita Pesquisar(int cod)
        {
            // Find checks entities already tracked by the context before querying the database, so
            // rows added but not yet saved can be returned.
            agrotoxico_TAB_Receita dataBaseReceitaDiagnosticos = _db.agrotoxico_TAB_Receita.Find(cod);

            if (dataBaseReceitaDiagnosticos == null)
                throw new RegraDeNegocioException("Receita pesquisada não foi encontrada.");

            return dataBaseReceitaDiagnosticos;
        }
    }
}
