/*
 * Configures TAB_RegrasICMS in three steps: its table and Cod key, the storage of its aliquotas,
 * bases and MVA, and nine one-to-many collections that point back at a rule through CodRegrasICMS.
 * Each link turns cascade delete off. Whether a link is optional or required decides whether the
 * dependent's CodRegrasICMS may be null.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasICMSMap : EntityTypeConfiguration<TAB_RegrasICMS>
    {
        public TAB_RegrasICMSMap()
        {
            ToTable("TAB_RegrasICMS");
            HasKey(s => s.Cod);

            // Most of these values use SQL Server money at precision 19,4, which keeps four
            // decimal places; an Aliquota of 17.5 is stored as 17.5000.
            Property(s => s.Aliquota).HasPrecision(19, 4).HasColumnType("money");
            // AliquotaFCPICMS alone is decimal(6,4): two digits before the point and four after,
            // so its magnitude is at most 99.9999.
            Property(s => s.AliquotaFCPICMS).HasPrecision(6, 4);
            Property(s => s.AliquotaICMDiferido).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.AliquotaST).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.Base).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.BaseST).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.MVA).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.PercentualCargaTributariaMedia).HasPrecision(19, 4).HasColumnType("money");

            // AliquotaBeneficioFiscal declares precision 7,4, three integer digits and four
            // decimals such as 123.4567, together with the money column type.
            Property(s => s.AliquotaBeneficioFiscal).HasPrecision(7, 4).HasColumnType("money");

            // WithOptional leaves CodRegrasICMS nullable on this dependent, so a row can exist
            // with no rule. With cascade off, deleting a rule does not delete these rows.
            HasMany(e => e.TAB_PedidosItens).WithOptional(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_NotasItens).WithOptional(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_PreVendaItens).WithOptional(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            // WithRequired makes CodRegrasICMS mandatory here and on the NaturezaOperacao,
            // ProdutosCategoriaFiscal and CodigoAjusteFiscal links. With no cascade, a rule still
            // referenced by any of those rows cannot be deleted until those rows are removed.
            HasMany(e => e.TAB_RegrasICMSClientes).WithRequired(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSEmpresas).WithOptional(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSNaturezaOperacao).WithRequired(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSNCM).WithOptional(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSProdutosCategoriaFiscal).WithRequired(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSCodigoAjusteFiscal).WithRequired(e => e.TAB_RegrasICMS).HasForeignKey(e => e.CodRegrasICMS).WillCascadeOnDelete(false);

        }

    }
}
