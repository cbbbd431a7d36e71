/*
 * Builds a query listing the companies linked to one ICMS rule. Each link row is joined to its
 * company record and projected into an MV_EmpresasRegrasICMS view model, ordered by link key.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas
{
    public class ConsultarRegrasICMSEmpresas
    {
        DataBaseEntities _db;

        public ConsultarRegrasICMSEmpresas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The query is deferred and runs only when the caller enumerates it. The inner join drops
        /// any link whose company row is absent.
        /// </summary>
        public IQueryable<MV_EmpresasRegrasICMS> CarregarDadosEmpresas(int codRegrasICMS)
        {
            var iq = from regFil in _db.TAB_RegrasICMSEmpresas
                     join fil in _db.TAB_Empresas
                     on regFil.CodEmpresas equals fil.Cod
                     where regFil.CodRegrasICMS == codRegrasICMS
                     orderby regFil.Cod
                     select new MV_EmpresasRegrasICMS
                     {
                         Cod = regFil.Cod,
                         CodEmpresas = fil.Cod,
                         Descricao = fil.Descricao
                     };
            return iq;
        }
    }
}
