/*
 * Inserts or updates a SQL definition from its MV_DefinicoesSQLs model. A positive Cod selects
 * editing of the stored row; otherwise a new entity is created. In both cases Nome and the SQL
 * text are copied, Validar runs with the matching validation type, and the entity is marked
 * modified or added. SaveChanges runs only when persisteEntidade is true, so callers can batch
 * work on a shared context.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs
{
    public class GravarDefinicoesSQLs
    {
        private DataBaseEntities _db;

        public GravarDefinicoesSQLs(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosSQLs Gravar(MV_DefinicoesSQLs mvDefinicoesSQLs, bool persisteEntidade)
        {
            var geradorRelatoriosSQLs = new TAB_GeradorRelatoriosSQLs();
            var tipoDeValidacao = TipoDeValidacao.Incluir;

            if (mvDefinicoesSQLs.Cod > 0)
            {
                tipoDeValidacao = TipoDeValidacao.Editar;
                geradorRelatoriosSQLs = _db.TAB_GeradorRelatoriosSQLs.Find(mvDefinicoesSQLs.Cod);

                // A Cod that no longer exists is reported rather than inserted as a new row.
                if (geradorRelatoriosSQLs == null)
                    throw new RegraDeNegocioException("Definição de SQL não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }
            else
            {
                // The version code is set only on insert; an edit carrying a different
                // CodGeradorRelatoriosVersoes keeps the stored one.
                geradorRelatoriosSQLs.CodGeradorRelatoriosVersoes = mvDefinicoesSQLs.CodGeradorRelatoriosVersoes;
            }

            geradorRelatoriosSQLs.Nome = mvDefinicoesSQLs.Nome;
            geradorRelatoriosSQLs.SQLConsulta = mvDefinicoesSQLs.SQLConsultas;

            geradorRelatoriosSQLs.Validar(tipoDeValidacao, _db);

            if (tipoDeValidacao == TipoDeValidacao.Editar)
                _db.Entry(geradorRelatoriosSQLs).State = EntityState.Modified;
            else
                _db.TAB_GeradorRelatoriosSQLs.Add(geradorRelatoriosSQLs);
            if (persisteEntidade)
                _db.SaveChanges();

            return geradorRelatoriosSQLs;
        }
    }
}
