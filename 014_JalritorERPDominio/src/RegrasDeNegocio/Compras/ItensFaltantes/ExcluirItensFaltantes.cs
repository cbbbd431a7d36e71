/*
 * Deletes missing-item records by code through the supplied or an own context. Each record is
 * looked up, validated for deletion, then removed. persisteEntidade decides whether SaveChanges
 * runs here or is left to a caller that shares the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes
{
    public class ExcluirItensFaltantes
    {
        private DataBaseEntities db;

        public ExcluirItensFaltantes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int codItensFaltantes, bool persisteEntidade = true)
        {
            var itensFaltantes = this.db.TAB_ComprasItensFaltantes.Find(codItensFaltantes);
            // A missing code stops with a business-rule error before anything is removed.
            if (itensFaltantes == null)
                throw new RegraDeNegocioException("Registro não encontrado para realizar a exclusão.");

            // Validation comes before Remove, so a rejected delete leaves the record in the
            // context.
            itensFaltantes.Validar(TipoDeValidacao.Delete, this.db);

            this.db.TAB_ComprasItensFaltantes.Remove(itensFaltantes);

            if (persisteEntidade)
                this.db.SaveChanges();
        }

        public void Excluir(List<int> codItensFaltantes, bool persisteEntidade = true)
        {
            // Each code runs the single overload in list order. With persisteEntidade true each
            // removal is saved on its own, so an error on a later code leaves earlier deletions
            // already saved.
            foreach (var item in codItensFaltantes) 
            {
                this.Excluir(item, persisteEntidade);
            }
        }
    }
}
