/*
 * Deletes withheld-at-source rows by key, either one at a time or as a batch committed by a single
 * SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using U = Jalritor.Util;
using System.Data.Entity;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte
{
    public class ExcluirValoresRetidosFonte
    {
        DataBaseEntities _db;

        public ExcluirValoresRetidosFonte(DataBaseEntities db = null)
        {
            // "is object" is a non-null test. A supplied context is reused so that deletions can
            // share a save with other work.
            if (db is object)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The row must exist, or RegraDeNegocioException is thrown, and it is validated in delete
        /// mode before Remove. With persisteEntidade false the removal stays pending in the
        /// context.
        /// </summary>
        public void Excluir(int codValorRetido, bool persisteEntidade = true)
        {
            try
            {
                var registro = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Find(codValorRetido);

                if (registro is null)
                    throw new RegraDeNegocioException("Registro do Valor Retido na Fonte não foi encontrado para realizar a exclusão.");

                registro.Validar(U.TipoDeValidacao.Excluir, _db);
                _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Remove(registro);

                if(persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }

        }

        public void Excluir(List<int> codValorRetidos)
        {
            try
            {
                // An empty list does nothing and skips SaveChanges. Each item is removed without
                // saving, so one SaveChanges commits them together. If any item is missing or
                // fails validation, the exception is raised before that save, and earlier removals
                // remain only as pending changes in the context.
                if (codValorRetidos.Count > 0)
                {
                    foreach (var item in codValorRetidos)
                    {
                        Excluir(item, false);
                    }

                    _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }

        }
    }
}
