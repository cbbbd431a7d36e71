/*
 * Reads the company codes linked to one user permission for remote release, and returns an empty
 * list when none are stored; a shared context may be passed in, otherwise a new one is created.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissoes.SenhaLiberacaoRemotaEmpresas
{
    public class PesquisarSenhaLiberacaoRemotaEmpresas
    {
        private DataBaseEntities _db;

        public PesquisarSenhaLiberacaoRemotaEmpresas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public List<int> RetornaCodEmpresaPermissoesSenhaLiberacaoRemota(int codPermissaoUsuarios)
        {
            return _db.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas.Where(upl => upl.CodUsuariosPermissoes == codPermissaoUsuarios)
                .Select(upl => upl.CodEmpresas).ToList();
        }
    }
}
