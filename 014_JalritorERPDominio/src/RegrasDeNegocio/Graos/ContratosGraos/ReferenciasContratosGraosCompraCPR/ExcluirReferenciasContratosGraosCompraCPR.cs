/*
 * Deletes grain-contract CPR references from the held context, either by one code or by a list.
 * Each deletion looks up the row, runs the Excluir validation and then removes it. The list form
 * defers saving so that all removals commit in one SaveChanges.
 */
using System.Collections.Generic;
using System.Web;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR
{
    public class ExcluirReferenciasContratosGraosCompraCPR
    {
        DataBaseEntities db;

        public ExcluirReferenciasContratosGraosCompraCPR(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        public void Excluir(int codReferenciasContratosGraosCompraCPR, bool persisteEntidade = true)
        {
            var entity = db.TAB_ContratosGraosReferenciasContratosGraosCPR.Find(codReferenciasContratosGraosCompraCPR);

            // Find returns null for an unknown code, so a missing row is reported as a
            // business-rule error rather than silently removing nothing.
            if (entity == null) throw new RegraDeNegocioException("Referência do Contrato(compra/cpr) não foi encontrado para realizar a exclusão.");

            entity.Validar(TipoDeValidacao.Excluir, db);

            db.TAB_ContratosGraosReferenciasContratosGraosCPR.Remove(entity);

            if (persisteEntidade)
                db.SaveChanges();
        }
        public void Excluir(List<int> listacodReferenciasContratosGraosCompraCPR, bool persisteEntidade = true)
        {
            foreach (int codReferenciasContratosGraosCompraCPR in listacodReferenciasContratosGraosCompraCPR)
            {
                // If any code fails, the exception leaves earlier removals tracked but unsaved. An
                // empty list still calls SaveChanges when persisteEntidade is true.
                Excluir(codReferenciasContratosGraosCompraCPR, false);
            }

            if (persisteEntidade)
                db.SaveChanges();
        }


    }
}
