/*
 * Entity Framework mapping for TAB_SementesTratamentos that sets its table and Cod key. It
 * declares the treatment as principal of two collections linked through CodSementesTratamentos:
 * one optional, one required.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_SementesTratamentosMap : EntityTypeConfiguration<TAB_SementesTratamentos>
    {
        public TAB_SementesTratamentosMap()
        {
            ToTable("TAB_SementesTratamentos");
            HasKey(s => s.Cod);

            // Addendum lots may have no treatment, so the key is nullable on them. Deletes do not
            // cascade.
            HasMany(e => e.TAB_SementesTermoAditivoLotes).WithOptional(e => e.TAB_SementesTratamentos)
                .HasForeignKey(e => e.CodSementesTratamentos).WillCascadeOnDelete(false);

            // Seed treatment rows always require a treatment, so the key is non-nullable. Deletes
            // do not cascade.
            HasMany(e => e.TAB_TratamentosSementes).WithRequired(e => e.TAB_SementesTratamentos)
                .HasForeignKey(e => e.CodSementesTratamentos).WillCascadeOnDelete(false);
        }
    }
}
