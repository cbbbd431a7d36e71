/*
 * Deletes an ICMS rule or only its attached file, both through one database context that is passed
 * in or created here. Each path loads the rule with Find, runs Validar for the operation and marks
 * the change. The database is written, and the file under ../RegrasICMS/{Cod}/ deleted, only when
 * persisteEntidade is true; otherwise the caller must save on the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS
{
    public class ExcluirRegrasICMS
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null db creates a private context; passing one lets these changes join the caller's
        /// other pending changes in one SaveChanges.
        /// </summary>
        public ExcluirRegrasICMS(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// Realiza a exclusão da regra do ICMS
        /// </summary>
        public void Excluir(int codRegrasICMS, bool persisteEntidade) 
        {
            TAB_RegrasICMS tabRegrasICMS = this._db.TAB_RegrasICMS.Find(codRegrasICMS);

            if (tabRegrasICMS == null)
                throw new RegraDeNegocioException("Não foi possível remover, regra ICMS não encontrada.");

            tabRegrasICMS.Validar(TipoDeValidacao.ExcluirEntidade, this._db);
            this._db.TAB_RegrasICMS.Remove(tabRegrasICMS);

            // With persisteEntidade false the rule is only marked for removal and its file stays
            // on disk.
            if (persisteEntidade)
            {
                // Se for persistir remover os dados da entidade no banco e deleta o arquivo caso o parametro seja true
                string caminhoArquivo = String.Format(@"../RegrasICMS/{0}/", tabRegrasICMS.Cod);
                string nomeArquivo = tabRegrasICMS.NomeArquivo;

                // Path and name are read first and the file is deleted only after SaveChanges
                // returns, so a failed save leaves the file in place.
                this._db.SaveChanges();

                if (!string.IsNullOrEmpty(nomeArquivo))
                    ArquivosHelper.DeletarArquivo(caminhoArquivo, nomeArquivo, null);                
            }
        }

        /// <summary>
        /// Realiza a exclusão somente os arquivos
        /// </summary>
        public void ExcluirArquivos(int codRegrasICMS, bool persisteEntidade = true)
        {
            TAB_RegrasICMS tabRegrasICMS = this._db.TAB_RegrasICMS.Find(codRegrasICMS);

            // An unknown code gives null from Find, which the overload rejects with
            // RegraDeNegocioException; its returned path is discarded here.
            this.ExcluirArquivos(tabRegrasICMS, persisteEntidade);
        }
        
        /// <summary>
        /// Realiza a exclusão somente dos arquivos passando a entidade
        /// </summary>
        public string ExcluirArquivos(TAB_RegrasICMS tabRegrasICMS, bool persisteEntidade = true)
        {
            if (tabRegrasICMS == null)
                throw new RegraDeNegocioException("Regra de ICMS não encontrada para realizar a exclusão do arquivo.");
            
            string retorno = string.Empty;
            string nomeArquivo = tabRegrasICMS.NomeArquivo;
            string caminhoArquivo = String.Format(@"../RegrasICMS/{0}/", tabRegrasICMS.Cod);

            tabRegrasICMS.NomeArquivo = string.Empty;
            tabRegrasICMS.Validar(TipoDeValidacao.Editar, this._db);
            this._db.Entry(tabRegrasICMS).State = System.Data.Entity.EntityState.Modified;

            if (persisteEntidade)
            {
                this._db.SaveChanges();
                ArquivosHelper.DeletarArquivo(caminhoArquivo, nomeArquivo, null);
            }
            else
            {
                // Without saving, the old file's path is returned so the caller can delete it
                // after its own save, e.g. Cod 15 and NomeArquivo a.pdf give
                // ../RegrasICMS/15/a.pdf; after a save the result is empty.
                retorno = string.Format("{0}{1}", caminhoArquivo, nomeArquivo);
            }

            return retorno;
        }
    }
}
