/*
 * Tells Entity Framework's fluent API, in the constructor, how TAB_Funcionarios and the rows that
 * point at it are stored. WithRequired marks a dependent whose key column must always hold an
 * employee. WithOptional marks one whose column may be null. An empty WithRequired() or
 * WithOptional() marks a dependent with no navigation property back to the employee.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Entity Framework configuration for TAB_Funcionarios, which has no other map: its key, and the
    /// links whose key column the dependents name (CodFuncionarios, and CodFuncionariosGerentesAuxiliares
    /// for the assistant managers). As in the other maps, deleting an employee never cascades.
    /// </summary>
    internal class TAB_FuncionariosMap : EntityTypeConfiguration<TAB_Funcionarios>
    {
        public TAB_FuncionariosMap()
        {
            // Fixes the table name, so EF's pluralising naming convention does not apply.
            this.ToTable("TAB_Funcionarios");
            this.HasKey(s => s.Cod);

            // TAB_FuncionariosGerentesAuxiliares points at TAB_Funcionarios twice, so each of the
            // two links names its own key column; otherwise EF could not tell which navigation
            // pairs with which.
            this.HasMany(e => e.TAB_FuncionariosGerentesAuxiliares)
                .WithRequired(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FuncionariosGerentesAuxiliares_GerentesAuxiliares)
                .WithRequired(e => e.TAB_Funcionarios_GerentesAuxiliares)
                .HasForeignKey(e => e.CodFuncionariosGerentesAuxiliares)
                .WillCascadeOnDelete(false);

            // With cascade off, required dependents such as these must be removed or repointed
            // before their employee is deleted, or the database refuses the delete.
            this.HasMany(e => e.TAB_ECommerceFuncionarios)
                .WithRequired(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RequisicoesCompras)
                .WithRequired(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            // TAB_ClientesVeiculos, TAB_PedidosConfiguradorCopia and TAB_OrdensServicosNewProdutos
            // rows may keep CodFuncionarios null.
            this.HasMany(e => e.TAB_ClientesVeiculos)
                .WithOptional(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosConfiguradorCopia)
                .WithOptional(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNewProdutos)
                .WithOptional(e => e.TAB_Funcionarios)
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            // Only the collection side of these links can be navigated; the key column is still
            // required.
            this.HasMany(e => e.TAB_AgendamentoFeriasFuncionarios)
                .WithRequired()
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosFuncionarios)
                .WithRequired()
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            // Users and provider contacts may hold a null CodFuncionarios and have no property
            // back to the employee.
            this.HasMany(e => e.TAB_Usuarios)
                .WithOptional()
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProvedoresContatos)
                .WithOptional()
                .HasForeignKey(e => e.CodFuncionarios)
                .WillCascadeOnDelete(false);
        }
    }
}
