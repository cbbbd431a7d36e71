/*
 * Deletes TAB_RegrasEnvioDocumentosArquivos rows by key, one at a time or from a list, validating
 * each with TipoDeValidacao.Exclusao before removing it. The list overload defers saving by
 * calling the single overload with persisteEntidade false, then saves once. Passing false there
 * leaves the commit to the caller sharing the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos
{
    public class ExcluirRegrasEnvioDocumentosArquivos
    {
        private DataBaseEntities _db;
        public ExcluirRegrasEnvioDocumentosArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasEnvioDocumentosArquivos, bool persisteEntidade = true)
        {
            TAB_RegrasEnvioDocumentosArquivos RegrasEnvioDocumentosArquivos = _db.TAB_RegrasEnvioDocumentosArquivos.Find(codRegrasEnvioDocumentosArquivos);

            // An unknown key throws RegraDeNegocioException before anything is removed.
            if (RegrasEnvioDocumentosArquivos == null)
                throw new RegraDeNegocioException("Não foi possível remover, arquivo da regra de envio de documentos não encontrado");

            RegrasEnvioDocumentosArquivos.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_RegrasEnvioDocumentosArquivos.Remove(RegrasEnvioDocumentosArquivos);

            if (persisteEntidade)
                _db.SaveChanges();
        }
        /// <summary>
        /// Exceptions pass through unwrapped. On failure, files removed earlier in the loop stay
        /// marked on the context but are not saved here.
        /// </summary>
        public void Excluir(List<int> codRegrasEnvioDocumentosArquivos, bool persisteEntidade = true)
        {
            foreach (int codRegrasEnvioDocumentosArquivo in codRegrasEnvioDocumentosArquivos)
            {
                Excluir(codRegrasEnvioDocumentosArquivo, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
