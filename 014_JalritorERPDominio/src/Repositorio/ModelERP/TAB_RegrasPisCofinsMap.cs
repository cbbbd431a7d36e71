/*
 * Configures TAB_RegrasPisCofins: its table and Cod key, money storage for its two aliquotas and
 * PercentualReducaoBaseCalculoPisCofins, and five one-to-many collections that point back at it
 * through CodRegrasPisCofins, none with cascade delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasPisCofinsMap : EntityTypeConfiguration<TAB_RegrasPisCofins>
    {
        public TAB_RegrasPisCofinsMap()
        {
            ToTable("TAB_RegrasPisCofins");
            HasKey(s => s.Cod);

            // All three fields use SQL Server money at precision 19,4, so four decimal places are
            // kept: 7.6 becomes 7.6000.
            Property(s => s.AliquotaCofins).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.AliquotaPis).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.PercentualReducaoBaseCalculoPisCofins).HasPrecision(19, 4).HasColumnType("money");


            // TAB_RegrasPisCofinsNaturezaOperacao, Empresas and ProdutosCategoriaFiscal rows
            // require a rule. TAB_NotasItens and TAB_RegrasPisCofinsNCM rows may leave
            // CodRegrasPisCofins null. A rule still referenced by a required row cannot be
            // deleted.
            HasMany(e => e.TAB_RegrasPisCofinsNaturezaOperacao).WithRequired(e => e.TAB_RegrasPisCofins).HasForeignKey(e => e.CodRegrasPisCofins).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasPisCofinsEmpresas).WithRequired(e => e.TAB_RegrasPisCofins).HasForeignKey(e => e.CodRegrasPisCofins).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_NotasItens).WithOptional(e => e.TAB_RegrasPisCofins).HasForeignKey(e => e.CodRegrasPisCofins).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasPisCofinsNCM).WithOptional(e => e.TAB_RegrasPisCofins).HasForeignKey(e => e.CodRegrasPisCofins).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasPisCofinsProdutosCategoriaFiscal).WithRequired(e => e.TAB_RegrasPisCofins).HasForeignKey(e => e.CodRegrasPisCofins).WillCascadeOnDelete(false);


        }
    }
}
