/*
 * Maps TAB_UsuariosProdutosPrecosTipos to its same-named Entity Framework 6 table and names Cod as
 * primary key, which convention-based discovery would otherwise miss.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosProdutosPrecosTiposMap : EntityTypeConfiguration<TAB_UsuariosProdutosPrecosTipos>
    {
        public TAB_UsuariosProdutosPrecosTiposMap()
        {

            ToTable("TAB_UsuariosProdutosPrecosTipos");            
            
            HasKey(s => s.Cod);
            

        }
    }
}
