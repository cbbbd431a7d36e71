/*
 * Maps the TAB_NotasCartaCorrecao entity to its same-named table for Entity Framework, with Cod as
 * the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NotasCartaCorrecaoMap : EntityTypeConfiguration<TAB_NotasCartaCorrecao>
    {
        public TAB_NotasCartaCorrecaoMap()
        {
            this.ToTable("TAB_NotasCartaCorrecao");
            this.HasKey(s => s.Cod);
        }
    }
}
