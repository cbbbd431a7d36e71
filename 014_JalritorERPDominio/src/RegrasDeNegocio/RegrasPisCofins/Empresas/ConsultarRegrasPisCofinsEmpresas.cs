/*
 * Builds a deferred query that lists the companies linked to one PIS/COFINS rule. It joins the
 * rule-company link rows with the company table and keeps only the links of the given rule.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas
{
    public class ConsultarRegrasPisCofinsEmpresas
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in is shared with the caller. With null, the instance creates its own
        /// context.
        /// </summary>
        public ConsultarRegrasPisCofinsEmpresas(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Nothing runs until the result is enumerated, so _db must still be usable then. The inner
        /// join drops link rows whose company is missing. Cod is the link row's key, which the
        /// Excluir of ExcluirRegrasPisCofinsEmpresas expects, while CodEmpresas is the company's
        /// key.
        /// </summary>
        public IQueryable<MV_EmpresasOperacaoRegrasPisCofins> CarregarDadosEmpresas(int codRegrasPisCofins)
        {
            var mvEmpresasRegrasPisCofins = (from reEmp in _db.TAB_RegrasPisCofinsEmpresas
                                             join emp in _db.TAB_Empresas
                                             on reEmp.CodEmpresas equals emp.Cod
                                             where reEmp.CodRegrasPisCofins == codRegrasPisCofins
                                             orderby reEmp.Cod
                                             select new MV_EmpresasOperacaoRegrasPisCofins
                                             {
                                                 Cod = reEmp.Cod,
                                                 CodEmpresas = emp.Cod,
                                                 Descricao = emp.Descricao
                                             });
            return mvEmpresasRegrasPisCofins;
        }
    }
}
