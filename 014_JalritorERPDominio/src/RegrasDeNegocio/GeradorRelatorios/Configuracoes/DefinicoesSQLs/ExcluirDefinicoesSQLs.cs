/*
 * Removes SQL definitions of report-generator versions, either one at a time by code or entity, or
 * all of a version at once. Each removal runs Validar for deletion first. The persisteEntidade
 * flag decides whether SaveChanges runs now or is left to a caller sharing the same context.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs
{
    public class ExcluirDefinicoesSQLs
    {
        private DataBaseEntities _db;

        public ExcluirDefinicoesSQLs(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codDefinicaoSQL, bool persisteEntidade = true)
        {
            var geradorRelatoriosSQLs = _db.TAB_GeradorRelatoriosSQLs.Find(codDefinicaoSQL);
            Excluir(geradorRelatoriosSQLs, persisteEntidade);
        }

        public void Excluir(TAB_GeradorRelatoriosSQLs tabGeradorRelatoriosSQLs, bool persisteEntidade)
        {
            // A code that Find cannot resolve arrives here as null and is reported to the user
            // instead of failing in Remove.
            if (tabGeradorRelatoriosSQLs == null)
                throw new RegraDeNegocioException("Parâmetro do gerador de relatórios não encontrado para ser excluído.");

            tabGeradorRelatoriosSQLs.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_GeradorRelatoriosSQLs.Remove(tabGeradorRelatoriosSQLs);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void ExcluirTodas(int codGeradorRelatoriosVersao, bool persisteEntidade)
        {
            var queryGeradorRelatoriosSQLs = _db.TAB_GeradorRelatoriosSQLs.Where(ger => ger.CodGeradorRelatoriosVersoes == codGeradorRelatoriosVersao);
            var expression = PredicateBuilder.True<TAB_GeradorRelatoriosSQLs>();

            var geradorRelatoriosSQLs = queryGeradorRelatoriosSQLs.AsExpandable().Where(expression).ToList();
            // Each item is removed without saving, so the whole version is committed by the single
            // SaveChanges below; a version with no definitions removes nothing.
            geradorRelatoriosSQLs.ForEach(x => Excluir(x, false));

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
