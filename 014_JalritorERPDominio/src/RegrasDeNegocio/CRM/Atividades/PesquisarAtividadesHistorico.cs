/*
 * Keeps one database context for searching activity history, reusing the caller's or opening its
 * own.
 */
using System.Data.Entity;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class PesquisarAtividadesHistorico
    {
        private DataBaseEntities db;
        public PesquisarAtividadesHistorico(DataBaseEntities db = null)
        {
            // A null or omitted argument means a new context.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
