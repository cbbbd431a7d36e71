/*
 * Deletes one token SQL query row by key. It throws a business-rule exception when the row is
 * missing, then runs delete validation before removing the row and saving immediately.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi
{
    public class ExcluirTokenApiQuerySQL
    {
        DataBaseEntities _db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public ExcluirTokenApiQuerySQL(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Excluir os dados do token
        /// </summary>
        /// <param name="cod">Código do token</param>
        public void Excluir(int cod)
        {
            TAB_TokenAPIQuerySQL tokenApiQuerySQL = _db.TAB_TokenAPIQuerySQL.Find(cod);

            if (tokenApiQuerySQL == null)
                throw new RegraDeNegocioException("Query sql não foi encontrada para realizar a exclusão.");

            // If validation throws, the row is neither removed nor saved.
            tokenApiQuerySQL.Validar(Util.TipoDeValidacao.Delete, _db);

            _db.TAB_TokenAPIQuerySQL.Remove(tokenApiQuerySQL);
            // This commits all pending changes on the context, not only the removal.
            _db.SaveChanges();
        }

    }
}
