/*
 * Deletes operation-nature links of document-sending rules by their link code, one at a time or as
 * a list. Each removal is validated before it happens. The persisteEntidade flag decides whether
 * SaveChanges runs right away or waits for the caller's context.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao
{
    public class ExcluirRegrasEnvioDocumentosNaturezasOperacao
    {
        DataBaseEntities _db;

        public ExcluirRegrasEnvioDocumentosNaturezasOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find searches by primary key. It also sees entities already tracked by _db.
        /// </summary>
        public void Excluir(int codRegrasEnvioDocumentosNaturezas, bool persisteEntidade = true)
        {
            Repositorio.ModelERP.TAB_RegrasEnvioDocumentosNaturezas oRegrasEnvioDocumentosNaturezas
                = _db.TAB_RegrasEnvioDocumentosNaturezas.Find(codRegrasEnvioDocumentosNaturezas);

            // An unknown code stops the delete with a business-rule exception, and nothing is
            // removed.
            if (oRegrasEnvioDocumentosNaturezas == null)
                throw new RegraDeNegocioException("Não foi possível remover, natureza de operação da regra de envio de documentos não encontrada");

            // Validation runs before Remove, so any exception it throws leaves the entity still
            // tracked and unchanged.
            oRegrasEnvioDocumentosNaturezas.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_RegrasEnvioDocumentosNaturezas.Remove(oRegrasEnvioDocumentosNaturezas);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each code is passed with false, so all removals are saved in one SaveChanges at the end.
        /// If one code fails, the earlier removals stay pending in _db and are not saved here. An
        /// empty list still calls SaveChanges when persisteEntidade is true.
        /// </summary>
        public void Excluir(List<int> codRegrasEnvioDocumentosNaturezas, bool persisteEntidade = true)
        {
            foreach (var codRegrasEnvioDocumentosNatureza in codRegrasEnvioDocumentosNaturezas)
            {
                Excluir(codRegrasEnvioDocumentosNatureza, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
