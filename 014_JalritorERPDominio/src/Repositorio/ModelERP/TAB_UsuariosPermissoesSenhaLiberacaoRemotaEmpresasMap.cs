/*
 * Maps the entity to the TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas table, with Cod as its
 * key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresasMap :
        EntityTypeConfiguration<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>
    {
        public TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresasMap()
        {
            // No schema is passed, so the context's default schema applies.
            ToTable("TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas");

            HasKey(s => s.Cod);
        }
    }
}
