/*
 * Builds the CRM visibility queries for the logged-in user, narrowing contacts and users to those
 * the user may see. The bool overload drops inactive contacts and applies filters only when the
 * CRM plan is active. When it filters, a permission either limits rows to the user plus the
 * enabled user codes, or limits them to rows sharing the active user's CRM account.
 */
using AtualizacaoDataBase.Enumerados;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
     public partial class Permissao
    {
        public IQueryable<Repositorio.ModelERP.TAB_UsuariosGruposCRM> QueryUsuariosGruposCRM()
        {
            // The left join keeps groups with no members, so a row matches when the active user is
            // assigned directly or through group membership.
            return (from ugc in _db.TAB_UsuariosGruposCRM
                    from t in (from ug in _db.TAB_UsuariosGruposUsuarios
                               where ug.CodUsuariosGrupos == ugc.CodUsuariosGrupos
                               select new { ug }).DefaultIfEmpty()
                    where ugc.CodUsuarios == _db.UsuarioAtivo.Cod || t.ug.CodUsuarios == _db.UsuarioAtivo.Cod
                    select ugc);
        }

        public IQueryable<int> QueryUsuariosHabilitadosCRM()
        {
            int codUsuario = _db.SessionUser.Cod;
            // ToList materializes the enabled codes so Contains runs against an in-memory list in
            // the query.
            var usuariosHabilitados = QueryUsuariosHabilitadosCRM(codUsuario).Select(x => x.CodUsuariosCRM).ToList();
            var query = (from ct in _db.TAB_Contatos
                         join usu in _db.TAB_Usuarios on ct.Cod equals usu.CodContatos
                         where (usu.Cod == codUsuario || usuariosHabilitados.Contains(usu.Cod))
                         select ct.Cod);
            return query;
        }

        public IQueryable<object> QueryUsuariosHabilitadosCRM(bool verificaPermissaoVisualizaoUsuariosCRM = true)
        {
            var query = (from ct in _db.TAB_Contatos
                         join usu in _db.TAB_Usuarios on ct.Cod equals usu.CodContatos
                         where ct.Ativo == true
                         select new
                         {
                             Cod = ct.Cod,
                             Descricao = ct.Descricao,
                             CodUsuarios = usu.Cod,
                             CodContaCRM = usu.CodContaCRM
                         });

            // With the CRM plan active, passing false skips filtering unless the franchise license
            // is set.
            if (_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.maCRM) && (verificaPermissaoVisualizaoUsuariosCRM || _db.ConfGeral.SistemaFranquiasLicenca))
            {
                if (PermiteVisualizarRegistrosUsuariosCRM())
                {
                    int codUsuario = _db.SessionUser.Cod;
                    var usuariosHabilitados = QueryUsuariosHabilitadosCRM(codUsuario).Select(x => x.CodUsuariosCRM).ToList();
                    // The current user always stays visible even when absent from the enabled
                    // list.
                    query = query.Where(q => usuariosHabilitados.Contains(q.CodUsuarios) || q.CodUsuarios == codUsuario);
                }
                else if (_db.UsuarioPermissoesCRM.MostrarApenasDadosCanal)
                {
                    query = query.Where(x => x.CodContaCRM == _db.UsuarioAtivo.CodContaCRM);
                }
            }

            // Ordering comes after filtering, so every branch returns rows sorted by description.
            query = query.OrderBy(x => x.Descricao);

            return query;
        }
    }
}
