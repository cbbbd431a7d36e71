/*
 * Builds a deferred query of the descriptions of active price types a user may see, filtered by
 * the user's companies and by listings that hide a type from that user.
 */
using System;
using System.Linq;
using System.Data.Entity;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario {
    public partial class Permissao
    {

        public IQueryable<string> QueryTabelaPrecoDescricao(int codUsuario = 0)
        {
	        // Zero stands for the session user, so callers can leave the argument out.
	        if (codUsuario == 0)
	            codUsuario = _db.SessionUser.Cod;

	        var queryEmpresas = QueryEmpresas(codUsuario);
            // The left join keeps types with no company link, whose null company becomes 0 and
            // passes. A type linked to several allowed companies yields one row each, since
            // nothing removes duplicates. A type is left out when it is listed for the user
            // directly or for one of the user's groups.
            return
                from ppt in _db.TAB_ProdutosPrecosTipos
                from ppte in _db.TAB_ProdutosPrecosTiposEmpresas.Where(pte => pte.CodProdutosPrecosTipos == ppt.Cod)
                    .DefaultIfEmpty()
                where (ppt.Inativo ?? false) == false &&
                    (queryEmpresas.Contains(ppte.CodEmpresas ?? 0) || (ppte.CodEmpresas ?? 0) == 0) &&
                    (from up in _db.TAB_UsuariosProdutosPrecosTipos
                     from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == up.CodUsuariosGrupos)
                         .DefaultIfEmpty()
                     where up.CodUsuarios == codUsuario || ug.CodUsuarios == codUsuario
                     select up.CodProdutosPrecosTipos).Contains(ppt.Cod) == false
                select ppt.Descricao;

        }
    }
}
