/*
 * Removes an activity's link to Azure DevOps by clearing its integration id and saving at once,
 * leaving the activity row and its other fields in place.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class ExcluirVinculoIntegracaoAzureDevops
    {
        private DataBaseEntities _db;

        public ExcluirVinculoIntegracaoAzureDevops(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void ExcluirVinculo(Int32 codAtividades)
        {
            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);

            // An unknown code raises a business exception with a readable message instead of
            // failing on a null row.
            if (atividades == null)
                throw new RegraDeNegocioException("Atividade não foi encontrada para realizar a edição");

            // Only the link id is cleared; the row is not deleted.
            atividades.IdIntegracaoAzureDevops = null;

            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;

            _db.SaveChanges();
        }
    }
}
