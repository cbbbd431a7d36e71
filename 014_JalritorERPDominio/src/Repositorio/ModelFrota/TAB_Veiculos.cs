/*
 * Maps the fleet vehicle entity to table TAB_Veiculos in schema frota for Entity Framework. The
 * map sets Cod as key and links each of the three child collections back to the vehicle through an
 * optional CodVeiculos foreign key without cascade delete.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    public class frota_TAB_Veiculos
    {
        /// <summary>
        /// The collections start as empty HashSets so children can be added to a new vehicle
        /// without null checks.
        /// </summary>
        public frota_TAB_Veiculos()
        {
            this.frota_TAB_Viagens = new HashSet<frota_TAB_Viagens>();
            this.frota_TAB_VeiculosLancamentos = new HashSet<frota_TAB_VeiculosLancamentos>();
            this.frota_TAB_VeiculosAbastecimentos = new HashSet<frota_TAB_VeiculosAbastecimentos>();
        }

        public int Cod { get; set; }
        public Nullable<int> CodSubCentrosCusto { get; set; }
        public string Placa { get; set; }
        public Nullable<bool> IntegraViagemSofit { get; set; }

        /// <summary>
        /// The collections are virtual so Entity Framework can lazy-load them through proxies.
        /// </summary>
        public virtual ICollection<frota_TAB_Viagens> frota_TAB_Viagens { get; set; }
        public virtual ICollection<frota_TAB_VeiculosLancamentos> frota_TAB_VeiculosLancamentos { get; set; }
        public virtual ICollection<frota_TAB_VeiculosAbastecimentos> frota_TAB_VeiculosAbastecimentos { get; set; }
    }

    /// <summary>
    /// Entity Framework only applies this configuration once it is registered with the model
    /// builder.
    /// </summary>
    internal class frota_TAB_VeiculosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<frota_TAB_Veiculos>
    {
        public frota_TAB_VeiculosMap()
        {
            // Table & Column Mappings
            this.ToTable("TAB_Veiculos", "frota");

            // Primary Key
            this.HasKey(t => t.Cod);

            // Relationships
            this.HasMany(e => e.frota_TAB_Viagens)
                .WithOptional(e => e.frota_TAB_Veiculos)
                .HasForeignKey(e => e.CodVeiculos)
                .WillCascadeOnDelete(false);
            // With cascade off, the database does not delete a vehicle's postings along with it;
            // WithOptional lets those rows hold a null CodVeiculos.
            this.HasMany(e => e.frota_TAB_VeiculosLancamentos)
                .WithOptional(e => e.frota_TAB_Veiculos)
                .HasForeignKey(e => e.CodVeiculos)
                .WillCascadeOnDelete(false);
            // Refuellings follow the same rule, so each of the three child tables must be dealt
            // with before a vehicle that still has children can be removed.
            this.HasMany(e => e.frota_TAB_VeiculosAbastecimentos)
                .WithOptional(e => e.frota_TAB_Veiculos)
                .HasForeignKey(e => e.CodVeiculos)
                .WillCascadeOnDelete(false);
        }
    }
}
