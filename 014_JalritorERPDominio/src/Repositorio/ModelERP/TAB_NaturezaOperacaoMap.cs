/*
 * Configures how Entity Framework 6 maps TAB_NaturezaOperacao to its table, with Cod as the key,
 * and declares each one-to-many relationship in which its rows are the principal side. Every
 * relationship links three things: the collection on this entity, the inverse navigation on the
 * dependent, and the dependent's foreign-key property. All three must stay in step with the entity
 * classes. WithOptional leaves the dependent's foreign key nullable, while WithRequired makes it
 * mandatory. Cascade delete is switched off for every relationship, so deleting a row here never
 * removes its dependents automatically.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP  
{
internal class TAB_NaturezaOperacaoMap : EntityTypeConfiguration<TAB_NaturezaOperacao>
{
    public TAB_NaturezaOperacaoMap()
    {
        // Primary Key
        this.ToTable("TAB_NaturezaOperacao");
        // Every foreign key declared below points at Cod, so changing its name or type means
        // changing each dependent's Cod... property to match.
        this.HasKey(s => s.Cod);


                // Relationships        
        this.HasMany(e => e.TAB_ComexProcessos)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        // WithOptional makes CodNaturezaOperacao nullable, so a TAB_Contratos entry can be saved
        // without a TAB_NaturezaOperacao.
        this.HasMany(e => e.TAB_Contratos)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        // This collection pairs with its own navigation, TAB_NaturezaOperacaoFaturamentoVenda, and
        // its own key, CodNaturezaOperacaoFaturamentoVenda. EF therefore treats it as a
        // relationship separate from TAB_Contratos above, and neither key is confused with the
        // other.
        this.HasMany(e => e.TAB_ContratosFaturamentoVenda)
            .WithOptional(e => e.TAB_NaturezaOperacaoFaturamentoVenda)
            .HasForeignKey(e => e.CodNaturezaOperacaoFaturamentoVenda)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_ECommerces)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        // WithRequired makes the foreign key non-nullable, so each dependent row must reference an
        // existing row here. With cascade off, a delete here is not passed on, so those dependents
        // have to be removed or repointed first.
        this.HasMany(e => e.TAB_EmpresasNaturezaOperacao)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_NaturezaOperacaoGraos)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_Notas)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_OrdensServicosNew)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_PedidosConfiguradorCopia)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RegrasEnvioDocumentosNaturezas)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RegrasComissoes)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RegrasICMSNaturezaOperacao)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RegrasPisCofinsNaturezaOperacao)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RegrasPisCofinsRetencao)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_Romaneios)
            .WithOptional(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        // This dependent names its key CodNaturezasOperacoes, in the plural, unlike most
        // relationships here. Renaming it to match the others breaks the mapping unless the
        // dependent class is renamed too.
        this.HasMany(e => e.TAB_RotinasAutomaticasGiverNaturezasOperacoes)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezasOperacoes)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezasOperacoes)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_RotinasAutomaticasLancamentoCte)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_UsuariosNaturezaOperacao)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_NaturezaOperacaoGeradorRelatorios)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_ECommerceNaturezaOperacao)
            .WithRequired(e => e.TAB_NaturezaOperacao)
            .HasForeignKey(e => e.CodNaturezaOperacao)
            .WillCascadeOnDelete(false);
    }
}
}
