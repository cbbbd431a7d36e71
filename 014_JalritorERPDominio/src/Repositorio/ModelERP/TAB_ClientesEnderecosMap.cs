/*
 * Maps client addresses to TAB_ClientesEnderecos with key Cod and sets the coordinate column
 * types. It links each address to invoices in two roles, each optional and without cascading
 * delete.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ClientesEnderecosMap : EntityTypeConfiguration<TAB_ClientesEnderecos>
    {
        public TAB_ClientesEnderecosMap()
        {
            this.ToTable("TAB_ClientesEnderecos");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Properties
            this.Property(t => t.Latitude)
                .HasPrecision(9, 6)
                .HasColumnType("decimal");
            // decimal(9, 6) keeps six decimals and three integer digits, so a coordinate such as
            // -45.123456 or 180.000000 fits, up to 999.999999 in magnitude.
            this.Property(t => t.Longitude)
                .HasPrecision(9, 6)
                .HasColumnType("decimal");
            // Relationships
            this.HasMany(t => t.TAB_Notas)
                .WithOptional(t => t.TAB_ClientesEnderecos)
                .HasForeignKey(t => t.CodClientesEnderecos)
                .WillCascadeOnDelete(false);
            // This relation uses the pickup address column, CodClientesEnderecosRetirada, through
            // its own navigation pair, apart from the delivery address above.
            this.HasMany(t => t.TAB_Notas_Retirada)
                .WithOptional(t => t.TAB_ClientesEnderecos_Retirada)
                .HasForeignKey(t => t.CodClientesEnderecosRetirada)
                .WillCascadeOnDelete(false);
        }
    }
}
