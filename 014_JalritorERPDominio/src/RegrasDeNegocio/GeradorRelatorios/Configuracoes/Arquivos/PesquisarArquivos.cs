/*
 * Looks up report-generator files for three kinds of caller: those that need a single entity, a
 * projected list for one version, or the status of the versions the files belong to. Single
 * lookups go through Pesquisar, which turns a missing row into a RegraDeNegocioException with a
 * message for the user. The status lookups either reuse Pesquisar or join files to versions in one
 * query.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    public class PesquisarArquivos
    {
        private DataBaseEntities _db;

        public PesquisarArquivos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosArquivos Pesquisar(int codArquivo)
        {
            // Find returns an entity the context already tracks before it queries the database.
            var tabGeradorRelatoriosArquivos = _db.TAB_GeradorRelatoriosArquivos.Find(codArquivo);

            if (tabGeradorRelatoriosArquivos == null)
                throw new RegraDeNegocioException("Arquivo do gerador de relatórios não encontrado, realize a pesquisa novamente.");

            return tabGeradorRelatoriosArquivos;
        }

        public IQueryable<MV_Arquivos> PesquisarArquivosConfiguracao(int codGeradorRelatoriosVersao)
        {
            var query =
                _db.TAB_GeradorRelatoriosArquivos
                    .Where(a => a.CodGeradorRelatoriosVersoes == codGeradorRelatoriosVersao)
                    .Select(a => new MV_Arquivos
                        {
                            Cod = a.Cod,
                            CodGeradorRelatoriosVersoes = a.CodGeradorRelatoriosVersoes,
                            Descricao = a.Descricao
                        });

            if (query == null)
                throw new RegraDeNegocioException("Arquivo do gerador de relatórios não encontrado, realize a pesquisa novamente.");

            return query;
        }

        public StatusVersaoGeradorRelatorios PesquisarStatusArquivoGeradorRelatorios(int codArquivo)
        {
            var tabGeradorRelatoriosArquivos = Pesquisar(codArquivo);
            // The status comes from the version the file belongs to, reached through the
            // navigation property of the found entity.
            return tabGeradorRelatoriosArquivos.TAB_GeradorRelatoriosVersoes.Status;
        }

        public StatusVersaoGeradorRelatorios[] PesquisarStatusArquivosGeradorRelatorios(List<int> codArquivos)
        {
            // Yields one status per matching file, in no set order. Several files of one version
            // repeat that version's status, and unknown codes add nothing.
            return
                (from gra in _db.TAB_GeradorRelatoriosArquivos
                 join grv in _db.TAB_GeradorRelatoriosVersoes on gra.CodGeradorRelatoriosVersoes equals grv.Cod
                 where codArquivos.Contains(gra.Cod)
                 select grv.Status).ToArray();
        }
    }
}
