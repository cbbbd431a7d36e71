/*
 * Reads receipt diagnostic rows from an optionally shared context. It returns one row by key,
 * failing with a RegraDeNegocioException when absent, or all pending rows of the session user.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class PesquisarReceitaDiagnosticos
    {
        private DataBaseEntities _db;

        public PesquisarReceitaDiagnosticos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisa a receita Diagostico
        /// </summary>
        /// <param name="cod">Código da receita pesquisada</param>
        /// <returns>Entidade do banco recuperada</returns>
        public agrotoxico_TAB_ReceitaDiagnosticos Pesquisar(int cod)
        {
            agrotoxico_TAB_ReceitaDiagnosticos dataBaseReceitaDiagnosticos = _db.agrotoxico_TAB_ReceitaDiagnosticos.Find(cod);

            if (dataBaseReceitaDiagnosticos == null)
                throw new RegraDeNegocioException("Diagnóstico pesquisado não foi encontrado.");

            return dataBaseReceitaDiagnosticos;
        }

        /// <summary>
        /// Pesquisa os itens pendentes do usuario logado
        /// </summary>
        public List<agrotoxico_TAB_ReceitaDiagnosticos> PesquisarItensPendentesUsuario()
        {
            // Pending means owned by the context's SessionUser and not yet linked to a receipt,
            // the state Gravar leaves when neither a receipt object nor CodReceita is given.
            // Returns an empty list when there are none. The query runs in the database, so added
            // but unsaved rows are not included.
            return _db.agrotoxico_TAB_ReceitaDiagnosticos.Where(x => x.CodUsuarios == _db.SessionUser.Cod && x.CodReceita == null).ToList();
        }
    }
}
