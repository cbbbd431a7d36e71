namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros
{
    using System.Collections.Generic;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util.UI.Mensagens.Exception;

    /// <summary>
    /// Finds single filters or parameters and the entries a user has not yet attached to a saved
    /// report.
    /// </summary>
    public class PesquisarFiltrosParametros
    {
        private DataBaseEntities _db;
        public PesquisarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }
        /// <summary>
        /// Throws instead of returning null, so callers always receive an existing row.
        /// </summary>
        public TAB_GeradorRelatoriosFiltrosParametros Pesquisar(int codFiltroParametro)
        {
            var filtroParametro = this._db.TAB_GeradorRelatoriosFiltrosParametros.Find(codFiltroParametro);
            if (filtroParametro == null)
                throw new RegraDeNegocioException("Filtro/parâmetro do gerador de relatórios não encontrado, realize a pesquisa novamente.");

            return filtroParametro;
        }

        /// <summary>
        /// Retorna os filtros dos parametros pendentes, ou seja, que não foram gravados em uma configuração do gerador de relatórios
        /// </summary>
        /// <param name="codUsuarios">Código do usuário</param>
        /// <returns>Retorna uma lista de filtros de parametros pendentes</returns>
        public List<TAB_GeradorRelatoriosFiltrosParametros> RetornaFiltrosParametrosPendentes(int codUsuarios = 0)
        {
            // Zero means the session user; entries with a report code are left out, as they
            // already belong to a saved report.
            if (codUsuarios == 0) codUsuarios = this._db.SessionUser.Cod;
            return this._db.TAB_GeradorRelatoriosFiltrosParametros.Where(grfp => grfp.CodUsuarios == codUsuarios && grfp.CodGeradorRelatorios == null).ToList();
        }
    }
}
