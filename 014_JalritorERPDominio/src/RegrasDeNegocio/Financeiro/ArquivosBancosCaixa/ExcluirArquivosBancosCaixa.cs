/*
 * Deletes TAB_FinanceiroBancosCaixaArquivos rows after their Delete validation. Once the deletion
 * is saved, it also removes the row's folder on disk with all its contents. One overload loads the
 * row by code and the other takes a loaded entity. ExcluirTodosArquivos picks the rows for a
 * CodFinanceiroBancosCaixa, or the session user's rows with no such code, and deletes each one
 * through the entity overload. With persisteEntidade false the row is only marked removed in the
 * context and the folder is kept, so saving is left to the caller.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa
{
    public class ExcluirArquivosBancosCaixa
    {
        private DataBaseEntities _db;

        public ExcluirArquivosBancosCaixa(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws RegraDeNegocioException when no row has that code. The folder path comes from the
        /// row's Cod and needs HttpContext.Current; the method returns an empty string.
        /// </summary>
        public string Excluir(int codFinanceiroBancosCaixaArquivos, bool persisteEntidade = true)
        {
            var tabFinanceiroBancosCaixaArquivos = _db.TAB_FinanceiroBancosCaixaArquivos.Find(codFinanceiroBancosCaixaArquivos);
            if (tabFinanceiroBancosCaixaArquivos == null) throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            tabFinanceiroBancosCaixaArquivos.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_FinanceiroBancosCaixaArquivos.Remove(tabFinanceiroBancosCaixaArquivos);

            var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            var contextoHttp = HttpContext.Current;

            var pathBancosCaixa = contextoHttp.Server.MapPath(pathCliente.BancosCaixaFolder(tabFinanceiroBancosCaixaArquivos.Cod));
            var arquivoFisico = "";

            if (persisteEntidade)
            {
                // The database goes first and the files second: the folder is deleted only after
                // SaveChanges succeeds, so a failed save keeps the files of a row that still
                // exists.
                _db.SaveChanges();

                if (tabFinanceiroBancosCaixaArquivos != null && System.IO.Directory.Exists(pathBancosCaixa))
                    System.IO.Directory.Delete(pathBancosCaixa, true);
            }
            return arquivoFisico;
        } 

        /// <summary>
        /// Same steps for an entity that this _db already tracks, which EF needs for Remove; null
        /// is rejected with RegraDeNegocioException.
        /// </summary>
        public void Excluir(TAB_FinanceiroBancosCaixaArquivos tabFinanceiroBancosCaixaArquivos, bool persisteEntidade)
        {
            if (tabFinanceiroBancosCaixaArquivos == null) throw new RegraDeNegocioException("Arquivo não encontrado para ser excluído.");

            tabFinanceiroBancosCaixaArquivos.Validar( TipoDeValidacao.Delete, _db);

            _db.TAB_FinanceiroBancosCaixaArquivos.Remove(tabFinanceiroBancosCaixaArquivos);

            var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            var contextoHttp = HttpContext.Current;

            var pathBancosCaixa = contextoHttp.Server.MapPath(pathCliente.BancosCaixaFolder(tabFinanceiroBancosCaixaArquivos.Cod));

            if (persisteEntidade)
            {
                _db.SaveChanges();

                if (tabFinanceiroBancosCaixaArquivos != null && System.IO.Directory.Exists(pathBancosCaixa))
                    System.IO.Directory.Delete(pathBancosCaixa, true);
            }
        }

        public void ExcluirTodosArquivos(int codFinanceiroBancosCaixa = 0)
        {
            var lArquivos = new List<TAB_FinanceiroBancosCaixaArquivos>();

            var listQuery = _db.TAB_FinanceiroBancosCaixaArquivos.Select(rcp => rcp);

            var listPredicate = PredicateBuilder.True<TAB_FinanceiroBancosCaixaArquivos>();
            // The null-to-0 coalesce never matches here, because this branch runs only for a
            // positive code. Example: 7 deletes rows with code 7 from any user; 0 deletes the
            // session user's rows whose code is null.
            if (codFinanceiroBancosCaixa > 0) listPredicate = listPredicate.And(x => (x.CodFinanceiroBancosCaixa ?? 0) == codFinanceiroBancosCaixa);
            else listPredicate = listPredicate.And(x => (x.CodFinanceiroBancosCaixa == null) && (x.CodUsuarios == _db.SessionUser.Cod));

            //Aqui faz todas as procuras ao mesmo tempo, o where
            lArquivos = listQuery.AsExpandable().Where(listPredicate).ToList();
            // Each row is saved and its folder deleted one at a time, so a failure partway leaves
            // the earlier rows already deleted.
            lArquivos.ForEach(arquivo => Excluir(arquivo, true));
        }
    }
}
