/*
 * Maps TAB_IndicadoresNewParametrosConsultaSQL to its table, with Cod as the key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_IndicadoresNewParametrosConsultaSQLMap : EntityTypeConfiguration<TAB_IndicadoresNewParametrosConsultaSQL>
    {
        public TAB_IndicadoresNewParametrosConsultaSQLMap()
        {
            ToTable("TAB_IndicadoresNewParametrosConsultaSQL");
            HasKey(t => t.Cod);

            // Caps EnderecoLink at 255 characters, so the column is created with that length
            // instead of an unbounded one.
            Property(x => x.EnderecoLink).HasMaxLength(255);
        }
    }
    }
