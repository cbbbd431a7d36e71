/*
 * Read queries over report generator versions: lookup by key, a user's versions without a
 * generator code, a generator's production version, and the next version number.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{
    public class PesquisarVersao
    {
        private readonly DataBaseEntities _db;
        public PesquisarVersao(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws a business-rule error instead of returning null when the key is not found.
        /// </summary>
        public TAB_GeradorRelatoriosVersoes Pesquisar(int codVersao) =>
            _db.TAB_GeradorRelatoriosVersoes.Find(codVersao) ??
            throw new RegraDeNegocioException("Versão do gerador do relatórios não encontrada, realize a pesquisa novamente.");

        public TAB_GeradorRelatoriosVersoes[] PesquisarVersoesPendentesUsuario(int codUsuario)
        {
            return _db.TAB_GeradorRelatoriosVersoes.Where(versao =>
                versao.CodGeradorRelatorios == null && versao.CodUsuariosCriacao == codUsuario).ToArray();
        }

        public TAB_GeradorRelatoriosVersoes PesquisaVersaoProducao(int codGeradorRelatorios)
        {
            // The query is untracked, so the context does not watch the returned version. Returns
            // null when the generator has no production version.
            return _db.TAB_GeradorRelatoriosVersoes.AsNoTracking().FirstOrDefault(x =>
                x.CodGeradorRelatorios == codGeradorRelatorios && x.Status == StatusVersaoGeradorRelatorios.Producao);
        }

        public int RetornaProximaVersao(int codGeradorRelatorios)
        {
            // DefaultIfEmpty(0) makes the first number 1; with versions 1, 2 and 5, the result is
            // 6. A code of zero or below numbers among the session user's versions that have no
            // generator code.
            if (codGeradorRelatorios > 0)
                return _db.TAB_GeradorRelatoriosVersoes.Where(x => x.CodGeradorRelatorios == codGeradorRelatorios)
                    .Select(x => x.Versao)
                    .DefaultIfEmpty(0)
                    .Max() + 1;
            else
                return _db.TAB_GeradorRelatoriosVersoes.Where(x =>
                        x.CodUsuariosCriacao == _db.SessionUser.Cod && x.CodGeradorRelatorios == null)
                    .Select(x => x.Versao)
                    .DefaultIfEmpty(0)
                    .Max() + 1;

        }
    }
}
