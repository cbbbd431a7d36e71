/*
 * Binds TAB_UsuariosNaturezaOperacao to its same-named table keyed by Cod; its optional group link
 * is declared on the group side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosNaturezaOperacaoMap : EntityTypeConfiguration<TAB_UsuariosNaturezaOperacao>
    {
        public TAB_UsuariosNaturezaOperacaoMap()
        {
            ToTable("TAB_UsuariosNaturezaOperacao");
            HasKey(s => new { s.Cod, });
        }
    }
}
