/*
 * Builds the session user's employee-visibility permission from their
 * PermiteVisualizarRegistrosFuncionarios setting. For the two restricting settings, it gathers the
 * allowed employees. Depending on usoPorQuery, these come either as a deferred query of employee
 * codes or as a loaded list of code-and-name pairs.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        /// <summary>
        /// When the setting is neither DeFuncionariosHabilitados nor BloquearFuncionarios, the result is returned
        /// with no employees added.
        /// </summary>
        public MV_PermissaoUsuarioFuncionarios PermissaoFuncionarios(Boolean usoPorQuery = true)
        {
            int codUsuario = _db.SessionUser.Cod;

            MV_PermissaoUsuarioFuncionarios permissaoVisualizacaoFuncionarios = new MV_PermissaoUsuarioFuncionarios(usoPorQuery, _db.UsuarioPermissoes.PermiteVisualizarRegistrosFuncionarios);
            if (permissaoVisualizacaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados || permissaoVisualizacaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios) {

                int codUsuarioFuncionario = -1;
                // Under BloquearFuncionarios the code stays -1, so only DeFuncionariosHabilitados
                // adds the user's own employee. Both settings still match employees linked to the
                // user directly or to a group the user belongs to.
                if (permissaoVisualizacaoFuncionarios.PermiteVisualizarRegistros == Repositorio.ModelERP.PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados) codUsuarioFuncionario = _db.UsuarioAtivo.CodFuncionarios.Int();
                
                if (usoPorQuery) {
                    // The query is handed over unexecuted. DefaultIfEmpty turns the group lookup
                    // into a left join: a link whose group has no members still yields a pair with
                    // a null ug, so it counts when its own CodUsuarios is the user.
                    permissaoVisualizacaoFuncionarios.AdicionaFuncionariosQuery(_db.TAB_Funcionarios.Where(fun => fun.Cod == codUsuarioFuncionario || _db.TAB_UsuariosFuncionarios.SelectMany(uFun => _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == uFun.CodUsuariosGrupos).DefaultIfEmpty(), (uFun, ug) => new { uFun, ug }).Where(vinculo => vinculo.uFun.CodUsuarios == codUsuario || vinculo.ug.CodUsuarios == codUsuario).Select(vinculo => vinculo.uFun.CodFuncionarios).Contains(fun.Cod)).Select(fun => fun.Cod));
                }
                else {
                    IQueryable<TAB_Funcionarios> funs = _db.TAB_Funcionarios.Where(fun => (fun.Cod == codUsuarioFuncionario || _db.TAB_UsuariosFuncionarios.SelectMany(uFun => _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == uFun.CodUsuariosGrupos).DefaultIfEmpty(), (uFun, ug) => new { uFun, ug }).Where(vinculo => vinculo.uFun.CodUsuarios == codUsuario || vinculo.ug.CodUsuarios == codUsuario).Select(vinculo => vinculo.uFun.CodFuncionarios).Contains(fun.Cod)));
                    // Only three columns are fetched before AsEnumerable. The name choice then
                    // runs in memory and uses DescricaoReduzida unless it is null or empty, so an
                    // empty short name falls back to Descricao.
                    var lista = funs.Select(x => new { x.Cod, x.Descricao, x.DescricaoReduzida }).AsEnumerable().Select(x => new MV_Funcionario(x.Cod, String.IsNullOrEmpty(x.DescricaoReduzida) ? x.Descricao : x.DescricaoReduzida)).ToList();
                    permissaoVisualizacaoFuncionarios.AdicionaFuncionarios(lista);
                }
            }
            return permissaoVisualizacaoFuncionarios;
        }
    }
}
