using System.Data.Entity.Infrastructure;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        public IQueryable<int> QueryTabelaPreco(int codUsuario = 0)
        {
            // Zero selects the logged-in user.
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;
            var queryEmpresas = QueryEmpresas(codUsuario);

            // A table with no company link still gives one row with a null company, which counts
            // as 0 and is kept. A table linked to several companies can return its code once per
            // link.
            return
                from ppt in _db.TAB_ProdutosPrecosTipos
                from ppte in _db.TAB_ProdutosPrecosTiposEmpresas.Where( pte => pte.CodProdutosPrecosTipos == ppt.Cod ).DefaultIfEmpty()
                where     (ppt.Inativo ?? false) == false
                       && (queryEmpresas.Contains(ppte.CodEmpresas ?? 0) || (ppte.CodEmpresas ?? 0) == 0)
                       && (from up in _db.TAB_UsuariosProdutosPrecosTipos
                           from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == up.CodUsuariosGrupos)
                               .DefaultIfEmpty()
                           where up.CodUsuarios == codUsuario || ug.CodUsuarios == codUsuario
                           select up.CodProdutosPrecosTipos).Contains(ppt.Cod) == false
                select ppt.Cod;
        }
    }
}
