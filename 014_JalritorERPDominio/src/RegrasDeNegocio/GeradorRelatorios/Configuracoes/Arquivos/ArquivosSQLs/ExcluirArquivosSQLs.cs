/*
 * Removes links between a report file and its SQL definitions, either one at a time by key or
 * entity, or all links of one file. Each removal is validated before Remove is called on the
 * context, and persisteEntidade chooses whether SaveChanges runs now or is left to a caller
 * holding the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs
{
    public class ExcluirArquivosSQLs
    {
        private DataBaseEntities _db;

        public ExcluirArquivosSQLs(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codDefinicoesSQLs, bool persisteEntidade = true)
        {
                // Find looks up by primary key and yields null when no row matches, which the
                // entity overload turns into a RegraDeNegocioException.
                TAB_GeradorRelatoriosArquivosSQLs tabGeradorRelatoriosArquivosSQLs = _db.TAB_GeradorRelatoriosArquivosSQLs.Find(codDefinicoesSQLs);
                Excluir(tabGeradorRelatoriosArquivosSQLs, persisteEntidade);
        }
        public void Excluir(TAB_GeradorRelatoriosArquivosSQLs tabGeradorRelatoriosArquivosSQLs, bool persisteEntidade = true)
        {
                if (tabGeradorRelatoriosArquivosSQLs == null)
                    throw new RegraDeNegocioException("Definição SQL não foi encontrada para realizar a exclusão.");

                tabGeradorRelatoriosArquivosSQLs.Validar(TipoDeValidacao.Exclusao, _db);

                #region Gravação de dados
                _db.TAB_GeradorRelatoriosArquivosSQLs.Remove(tabGeradorRelatoriosArquivosSQLs);

                if (persisteEntidade)
                    _db.SaveChanges();
                #endregion
        }

        public void ExcluirTodos(int codArquivos, bool persisteEntidade)
        {
            // Loaded into a list first, so each row is removed with saving deferred and one
            // SaveChanges commits them together; with no matching rows nothing is removed, though
            // SaveChanges still commits anything else pending on the context.
            var tabs = _db.TAB_GeradorRelatoriosArquivosSQLs.Where(arq => arq.CodGeradorRelatoriosArquivos == codArquivos).ToList();

            tabs.ForEach((x) => Excluir(x, false));

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
