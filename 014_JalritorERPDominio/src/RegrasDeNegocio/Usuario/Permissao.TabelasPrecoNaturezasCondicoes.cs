/*
 * Builds queries over the session database context that yield the price types a user may use and
 * the operation types and payment conditions blocked for that user, from per-user and per-group
 * restriction rows. A user code of zero always resolves to the logged-in user. Results stay as
 * IQueryable so callers can compose them further, except the payment-condition list, which runs at
 * once. The description query reuses the operation-type query.
 */
using System.Data.Entity.Infrastructure;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        /// <summary>
        /// Returns codes of active price types that the user's companies may use and that no
        /// restriction row blocks for the user.
        /// </summary>
        public IQueryable<int> QueryTabelaPreco(int codUsuario = 0)
        {
            // Resolved before QueryEmpresas so the company filter and the block check use the same
            // user.
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;
            var queryEmpresas = QueryEmpresas(codUsuario);

            // The left join leaves ppte null for a price type with no company row; CodEmpresas
            // then becomes 0, so the type is open to every company.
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

        /// <summary>
        /// Operation types blocked for the user, directly or through a group the user belongs
        /// to: blocked for posting (bloquearLancamento) or for lookup. Zero selects the logged-in
        /// user.
        /// </summary>
        public IQueryable<int> QueryNaturezaOperacaoBloqueadas(bool bloquearLancamento = false, int codUsuario = 0)
        {
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;

            return
                from un in _db.TAB_UsuariosNaturezaOperacao
                from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == un.CodUsuariosGrupos).DefaultIfEmpty()
                where (un.CodUsuarios == codUsuario || ug.CodUsuarios == codUsuario)
                       && (bloquearLancamento ? un.BloquearLancamento : un.BloquearConsulta)
                select un.CodNaturezaOperacao;
        }

        /// <summary>
        /// Payment conditions blocked for the user, directly or through a group the user belongs
        /// to. Zero selects the logged-in user.
        /// </summary>
        public System.Collections.Generic.List<int> CondicoesPagamentoBloqueadas(int codUsuario = 0)
        {
            if (codUsuario == 0) codUsuario = _db.SessionUser.Cod;

            // A condition blocked both directly and through a group would appear twice without
            // Distinct; ToList runs the query here.
            return (from uc in _db.TAB_UsuariosCondicoes
                    where uc.CodUsuarios == codUsuario
                       || _db.TAB_UsuariosGruposUsuarios.Any(ug => ug.CodUsuarios == codUsuario && ug.CodUsuariosGrupos == uc.CodUsuariosGrupos)
                    select uc.CodCondicoes).Distinct().ToList();
        }

        public IQueryable<string> QueryNaturezaOperacaoBloqueadasDescricao(bool bloquearLancamento = false, int codUsuario = 0)
        {
            var naturezas = QueryNaturezaOperacaoBloqueadas(bloquearLancamento, codUsuario);
            // The blocked-code query stays unexecuted and is composed into this one.
            return from nat in _db.TAB_NaturezaOperacao
                   where naturezas.Contains(nat.Cod)
                   select nat.Descricao;
        }
    }
}
