/*
 * Removes fiscal category links of ICMS rules by key, one or many, and lets the caller decide when
 * the removal is saved.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal
{
    public class ExcluirProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        public ExcluirProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Finds the link by key, throws RegraDeNegocioException if absent, runs Deleting
        /// validation, then marks it removed; it is saved only when persisteEntidade is true.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade = true)
        {
            var registro = _db.TAB_RegrasICMSProdutosCategoriaFiscal.Find(cod);
            if (registro == null)
                throw new RegraDeNegocioException("Não foi possível remover, categoria fiscal da regra ICMS não encontrada.");

            registro.Validar(TipoDeValidacao.Deleting, _db);

            _db.TAB_RegrasICMSProdutosCategoriaFiscal.Remove(registro);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each removal skips saving so one SaveChanges commits them all; a missing code throws
        /// before that save, leaving earlier removals pending in the context.
        /// </summary>
        public void Excluir(List<int> codigos, bool persisteEntidade = true)
        {
            foreach (int cod in codigos)
            {
                Excluir(cod, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
