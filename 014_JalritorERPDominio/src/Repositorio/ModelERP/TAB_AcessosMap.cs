/*
 * Maps the TAB_Acessos entity to the table of the same name, with Cod as its single-column primary
 * key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AcessosMap : EntityTypeConfiguration<TAB_Acessos>
    {
        public TAB_AcessosMap()
        {
            ToTable("TAB_Acessos");
            HasKey(s => new { s.Cod, });
        }
    }
}
