/*
 * Reads nature-of-operation links of Giver routines. It can fetch one by primary key, failing with
 * a business-rule error when it is absent, or fetch all rows whose CodUsuarios equals the session
 * user's code.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes
{
    public class PesquisarRotinasAutomaticasGiverNaturezasOperacoes
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasGiverNaturezasOperacoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasGiverNaturezasOperacoes Pesquisar(int cod)
        {
            var rotinasAutomaticasGiverNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Find(cod);

            if (rotinasAutomaticasGiverNaturezasOperacoes == null)
                throw new RegraDeNegocioException("Configuração de integração Giver não encontrada, realize a pesquisa novamente.");

            return rotinasAutomaticasGiverNaturezasOperacoes;
        }

        /// <summary>
        /// Filters only by user code, not by routine, and runs the query at once; it returns an
        /// empty list when nothing matches.
        /// </summary>
        public List<TAB_RotinasAutomaticasGiverNaturezasOperacoes> RetornaNaturezasPendentesUsuario()
        {
            return _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Where(nat => nat.CodUsuarios == _db.SessionUser.Cod).ToList();
        }
    }
}
