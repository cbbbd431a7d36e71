/*
 * Merges the CRM permission rows that apply to a user into one record, whether each row is
 * assigned to the user directly or to a group the user belongs to. The same user-or-group filter
 * is also offered for content status rows, keyed on the active user of _db. The merge loads the
 * rows once, then picks the highest value found for each property.
 */
using System;
using System.ComponentModel;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        internal TAB_UsuariosPermissoesCRM CarregaPermissaoCRM(int codUsuario)
        {

            // The second from with DefaultIfEmpty acts as a left join, so a row with no matching
            // group still reaches the where and can qualify through CodUsuarios alone.
            var selectUsuariosPermissoesCRM = from perUCRM in _db.TAB_UsuariosPermissoesCRM
                                                 from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == perUCRM.CodUsuariosGrupos).DefaultIfEmpty()
                                                 where perUCRM.CodUsuarios == codUsuario || ug.CodUsuarios == codUsuario
                                                 select
                                                     perUCRM;

            var resultadoUsuariosPermissoesCRM = selectUsuariosPermissoesCRM.ToList();

            var retornoPadraoUsuariosPermissoesCRM = new TAB_UsuariosPermissoesCRM();

            var properties = TypeDescriptor.GetProperties(typeof(TAB_UsuariosPermissoesCRM));

            foreach (System.ComponentModel.PropertyDescriptor prop in properties)
            {
                try
                {
                    // Taking the highest value means a boolean flag ends up true if any matching
                    // row has it true; for example, rows holding false and true give true.
                    var val = resultadoUsuariosPermissoesCRM.OrderByDescending(x => prop.GetValue(x)).Select(x => prop.GetValue(x)).FirstOrDefault();
                    prop.SetValue(retornoPadraoUsuariosPermissoesCRM, val);
                }
                catch (Exception)
                {
                    //Caso a propriedade não exista na tabela de grupo, nada é feito
                }
            }

            return retornoPadraoUsuariosPermissoesCRM;
        }

        /// <summary>
        /// Returns the query without running it, so callers can add filters before it executes.
        /// </summary>
        public IQueryable<TAB_UsuariosBibliotecaConteudoStatusCRM> QueryUsuariosBibliotecaConteudoStatusCRM()
        {
            var selecUsuariosBibliotecaConteudoStatus = from ugc in _db.TAB_UsuariosBibliotecaConteudoStatusCRM
                                                 from ug in _db.TAB_UsuariosGruposUsuarios.Where(ug => ug.CodUsuariosGrupos == ugc.CodUsuariosGrupos).DefaultIfEmpty()
                                                 where ugc.CodUsuarios == _db.UsuarioAtivo.Cod || ug.CodUsuarios == _db.UsuarioAtivo.Cod
                                                 select
                                                     ugc;

            return selecUsuariosBibliotecaConteudoStatus;
        }
    }

}
