/*
 * Looks up, through its own or a given context, the city row of each company that passes a
 * caller's filter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades
{
    public class PesquisarCidades
    {
        private DataBaseEntities _db;

        public PesquisarCidades(DataBaseEntities db = null)
        {
            // Without a context passed in, the class opens its own.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The cities of the companies that match the condition (one per company, in company
        /// order).
        /// </summary>
        public List<TAB_Cidades> GetCidadesEmpresas(Expression<Func<TAB_Empresas, bool>> condicao)
        {
            // The inner join drops a company whose CodCidades has no city, and two companies in
            // one city return that city twice.
            return (from emp in _db.TAB_Empresas.Where(condicao)
                    join cid in _db.TAB_Cidades on emp.CodCidades equals cid.Cod
                    orderby emp.Cod
                    select cid).ToList();
        }
    }
}
