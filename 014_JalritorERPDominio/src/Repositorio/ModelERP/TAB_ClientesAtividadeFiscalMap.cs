/*
 * Maps TAB_ClientesAtividadeFiscal to its table with Cod as the key. It also declares four
 * one-to-many links from it, to TAB_Clientes, TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal,
 * TAB_RegrasICMS and TAB_RegrasPisCofins, each through a CodClientesAtividadeFiscal foreign key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesAtividadeFiscalMap : EntityTypeConfiguration<TAB_ClientesAtividadeFiscal>
    {
        public TAB_ClientesAtividadeFiscalMap()
        {
            ToTable("TAB_ClientesAtividadeFiscal");

            HasKey(s => s.Cod);

            // WithOptional makes CodClientesAtividadeFiscal nullable, so a client row may have no
            // fiscal activity. Cascade delete is switched off on all four links.
            HasMany(e => e.TAB_Clientes)
                .WithOptional(e => e.TAB_ClientesAtividadeFiscal)
                .HasForeignKey(e => e.CodClientesAtividadeFiscal)
                .WillCascadeOnDelete(false);

            // Unlike the other three links, this one uses WithRequired, so every rule row must
            // reference an activity and its foreign key is non-nullable.
            HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal)
                .WithRequired(e => e.TAB_ClientesAtividadeFiscal)
                .HasForeignKey(e => e.CodClientesAtividadeFiscal)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasICMS)
                .WithOptional(e => e.TAB_ClientesAtividadeFiscal)
                .HasForeignKey(e => e.CodClientesAtividadeFiscal)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasPisCofins)
                .WithOptional(e => e.TAB_ClientesAtividadeFiscal)
                .HasForeignKey(e => e.CodClientesAtividadeFiscal)
                .WillCascadeOnDelete(false);
        }
    }
}
