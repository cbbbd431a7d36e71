/*
 * Deletes every remote-release company row tied to one user permission, with an option to defer
 * the save so a caller sharing the context can commit the deletion together with other changes.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissoes.SenhaLiberacaoRemotaEmpresas
{
    public class ExcluirSenhaLiberacaoRemotaEmpresas
    {
        private DataBaseEntities _db;
        /// <summary>
        /// A null context creates a new one; passing one in lets the removals join that context's
        /// pending changes.
        /// </summary>
        public ExcluirSenhaLiberacaoRemotaEmpresas(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codUsuariosPermissoes, bool persisteEntidade)
        {
            // A code of zero or below, as for a permission not yet saved, deletes nothing.
            if (codUsuariosPermissoes > 0)
            {
                var listaExcluir = _db.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas.Select(usl => usl)
                    .AsExpandable().Where
                    (
                        PredicateBuilder.New<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>(true)
                        .And
                        (
                            x => x.CodUsuariosPermissoes == codUsuariosPermissoes
                        )
                    ).ToList();

                if (listaExcluir.Count > 0)
                {
                    _db.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas.RemoveRange(listaExcluir);

                    if (persisteEntidade)
                        _db.SaveChanges();
                }
            }
        }
    }
}
