/*
 * Maps TAB_FuncionariosProdutosGrupos to its same-named table and declares only Cod as key, so all
 * other columns follow Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_FuncionariosProdutosGruposMap : EntityTypeConfiguration<TAB_FuncionariosProdutosGrupos>
    {
        public TAB_FuncionariosProdutosGruposMap()
        {
            this.ToTable("TAB_FuncionariosProdutosGrupos");
            this.HasKey(s => s.Cod);

        }
    }
}
