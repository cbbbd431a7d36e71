/*
 * Deletes stored report files by key, by loaded entity, or all files of one report version. Each
 * deletion is validated before Remove is called. persisteEntidade decides whether SaveChanges
 * happens now or later on a context shared with the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using System.Security.Cryptography;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    public class ExcluirArquivos
    {
        private DataBaseEntities _db;

        public ExcluirArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codArquivos, bool persisteEntidade = true)
        {
            // A key with no row gives null from Find, so the call ends in the not-found
            // RegraDeNegocioException.
            TAB_GeradorRelatoriosArquivos tabGeradorRelatoriosArquivos = _db.TAB_GeradorRelatoriosArquivos.Find(codArquivos);
            Excluir(tabGeradorRelatoriosArquivos, persisteEntidade);
        }
        public void Excluir(TAB_GeradorRelatoriosArquivos tabGeradorRelatoriosArquivos, bool persisteEntidade = true)
        {
            if (tabGeradorRelatoriosArquivos == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            tabGeradorRelatoriosArquivos.Validar(TipoDeValidacao.Exclusao, _db);

            #region Gravação de dados
            _db.TAB_GeradorRelatoriosArquivos.Remove(tabGeradorRelatoriosArquivos);

            if (persisteEntidade)
                _db.SaveChanges();
            #endregion
        }

        public void ExcluirTodos(int codGeradorRelatoriosVersao, bool persisteEntidade)
        {
            // Matching files are listed up front, removed without individual saves, then committed
            // by at most one SaveChanges; an empty list removes nothing.
            var tabsGeradorRelatoriosArquivos = _db.TAB_GeradorRelatoriosArquivos.Where(arq => arq.CodGeradorRelatoriosVersoes == codGeradorRelatoriosVersao).ToList();

            tabsGeradorRelatoriosArquivos.ForEach((arquivo) => Excluir(arquivo,false));
            
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
