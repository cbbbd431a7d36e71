/*
 * Looks up value ranges in two ways: one range by primary key, raising a business-rule exception
 * when it is missing, or all ranges owned directly by a user rather than by an approval group.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores
{
    /// <summary>
    /// Manutenção dos dados da classe ainda não previstos nas regras de negócio
    /// </summary>
    public class PesquisarFaixasValores
    {
        private DataBaseEntities _db;

        #region .: Construtor :.

        public PesquisarFaixasValores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        #endregion

        #region .: Métodos :.

        public TAB_GruposAprovacoesFaixasValores Pesquisar(int cod)
        {
            var faixasValores = _db.TAB_GruposAprovacoesFaixasValores.Find(cod);
            if (faixasValores == null)
                throw new RegraDeNegocioException("Faixa de valores não encontrada!");

            return faixasValores;
        }

        public List<TAB_GruposAprovacoesFaixasValores> RetornaFaixasValoresPendentesUsuario(int codUsuarios = 0) 
        {
            // A codUsuarios of 0 means the session user, so callers can omit the argument.
            if (codUsuarios == 0)
                codUsuarios = _db.SessionUser.Cod;

            // Only rows with a user and no group match, which is the shape GravarFaixasValores
            // writes when the model's group code is not positive; ToList runs the query
            // immediately.
            return _db.TAB_GruposAprovacoesFaixasValores
                   .Where(gafv =>
                            gafv.CodUsuarios == codUsuarios &&
                            gafv.CodGruposAprovacoes == null
                         )
                   .ToList();
        }

        #endregion
    }
}
