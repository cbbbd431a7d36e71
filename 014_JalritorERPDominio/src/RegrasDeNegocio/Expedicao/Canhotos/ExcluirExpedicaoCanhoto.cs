/*
 * Deletes one delivery-receipt record by code and saves at once. A code that finds nothing raises
 * a business-rule error. There is no deferred-save option, so the removal is committed inside this
 * call.
 */
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos
{
    public class ExcluirExpedicaoCanhoto
    {
        private readonly DataBaseEntities _db;

        public ExcluirExpedicaoCanhoto(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codExpedicaoCanhoto)
        {
            var expedicaoCanhoto = this._db.TAB_ExpedicaoCanhotos.Find(codExpedicaoCanhoto);
            if (expedicaoCanhoto == null)
            {
                throw new RegraDeNegocioException("Erro ao localizar o canhoto da expedição.");
            }
            // Remove and SaveChanges run back to back, so any other pending change in a shared
            // context is saved too.
            this._db.TAB_ExpedicaoCanhotos.Remove(expedicaoCanhoto);
            this._db.SaveChanges();
        }
    }
}
