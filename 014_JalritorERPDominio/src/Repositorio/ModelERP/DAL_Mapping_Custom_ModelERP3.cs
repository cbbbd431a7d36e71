/*
 * Maps ten ERP entity types to same-named tables through EF6 fluent configuration, each keyed on
 * Cod. Each relationship is configured once, from the principal's collection side, so maps of pure
 * dependents such as TAB_TarefasTemposMap hold only a table and a key. A change to a link belongs
 * in the principal's map, because a second configuration written from the other side must match it
 * exactly. Cascade delete is switched off on every link here.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_SubCentrosCusto
    internal class TAB_SubCentrosCustoMap : EntityTypeConfiguration<TAB_SubCentrosCusto>
    {
        /// <summary>
        /// Only the join rows in TAB_CentrosCustoSubCentrosCusto must have a sub-center. The other
        /// five dependents take a nullable CodSubCentrosCusto, so they can exist with no sub-center
        /// assigned.
        /// </summary>
        public TAB_SubCentrosCustoMap()
        {
            // TABELA
            this.ToTable("TAB_SubCentrosCusto");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_CentrosCustoSubCentrosCusto).WithRequired(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
            // Cascade is already off by convention for these optional links, so the false settings
            // only make it explicit. The database itself will not clear these references when a
            // sub-center is deleted.
            this.HasMany(e => e.TAB_ComexDespesas).WithOptional(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Contratos_SubCentrosCusto).WithOptional(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_FinanceiroAdiantamentosConfiguracoes).WithOptional(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RequisicoesCompras).WithOptional(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ClientesVeiculos).WithOptional(e => e.TAB_SubCentrosCusto).HasForeignKey(e => e.CodSubCentrosCusto).WillCascadeOnDelete(false);
        }
    }

    // TAB_TabelasFonteDadosPermissoes
    internal class TAB_TabelasFonteDadosPermissoesMap : EntityTypeConfiguration<TAB_TabelasFonteDadosPermissoes>
    {
        public TAB_TabelasFonteDadosPermissoesMap()
        {
            // TABELA
            this.ToTable("TAB_TabelasFonteDadosPermissoes");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_TabelasFonteDados
    internal class TAB_TabelasFonteDadosMap : EntityTypeConfiguration<TAB_TabelasFonteDados>
    {
        /// <summary>
        /// Column and permission rows cannot exist without their TAB_TabelasFonteDados row. With
        /// cascade off, they must be deleted before the row they reference.
        /// </summary>
        public TAB_TabelasFonteDadosMap()
        {
            // TABELA
            this.ToTable("TAB_TabelasFonteDados");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_TabelasFonteDadosColunas).WithRequired(e => e.TAB_TabelasFonteDados).HasForeignKey(e => e.CodTabelasFonteDados).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_TabelasFonteDadosPermissoes).WithRequired(e => e.TAB_TabelasFonteDados).HasForeignKey(e => e.CodTabelasFonteDados).WillCascadeOnDelete(false);
        }
    }

    // TAB_TabelasFonteDadosColunas
    internal class TAB_TabelasFonteDadosColunasMap : EntityTypeConfiguration<TAB_TabelasFonteDadosColunas>
    {
        public TAB_TabelasFonteDadosColunasMap()
        {
            // TABELA
            this.ToTable("TAB_TabelasFonteDadosColunas");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_Tarefas
    internal class TAB_TarefasMap : EntityTypeConfiguration<TAB_Tarefas>
    {
        /// <summary>
        /// The link from TAB_Tarefas to TAB_TarefasTipos is declared in TAB_TarefasTiposMap. Only
        /// the TAB_TarefasTempos child collection is configured here, and each of its rows requires
        /// a CodTarefas.
        /// </summary>
        public TAB_TarefasMap()
        {
            // TABELA
            this.ToTable("TAB_Tarefas");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_TarefasTempos).WithRequired(e => e.TAB_Tarefas).HasForeignKey(e => e.CodTarefas).WillCascadeOnDelete(false);
        }
    }

    // TAB_TarefasTempos
    internal class TAB_TarefasTemposMap : EntityTypeConfiguration<TAB_TarefasTempos>
    {
        public TAB_TarefasTemposMap()
        {
            // TABELA
            this.ToTable("TAB_TarefasTempos");
            this.HasKey(s => s.Cod);
        }
    }

    // TAB_TarefasTipos
    internal class TAB_TarefasTiposMap : EntityTypeConfiguration<TAB_TarefasTipos>
    {
        /// <summary>
        /// Both TAB_Tarefas rows and crm_TAB_ConfiguracoesTarefas rows require a CodTarefasTipos.
        /// Because cascade is off, a type that either of them still references cannot simply be
        /// deleted.
        /// </summary>
        public TAB_TarefasTiposMap()
        {
            // TABELA
            this.ToTable("TAB_TarefasTipos");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_Tarefas).WithRequired(e => e.TAB_TarefasTipos).HasForeignKey(e => e.CodTarefasTipos).WillCascadeOnDelete(false);
            this.HasMany(e => e.crm_TAB_ConfiguracoesTarefas).WithRequired(e => e.TAB_TarefasTipos).HasForeignKey(e => e.CodTarefasTipos).WillCascadeOnDelete(false);
        }
    }

    // TAB_TelefonesTipos
    internal class TAB_TelefonesTiposMap : EntityTypeConfiguration<TAB_TelefonesTipos>
    {
        /// <summary>
        /// Both links in the phone chain are optional, so CodTelefonesTipos on a phone and
        /// CodTelefones on a TAB_ProvedoresContatos row may each be null. A phone can therefore
        /// exist without a type, and a contact without a phone.
        /// </summary>
        public TAB_TelefonesTiposMap()
        {
            // TABELA
            this.ToTable("TAB_TelefonesTipos");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_Telefones).WithOptional(e => e.TAB_TelefonesTipos).HasForeignKey(e => e.CodTelefonesTipos).WillCascadeOnDelete(false);
        }
    }
    
    // TAB_Telefones
    internal class TAB_TelefonesMap : EntityTypeConfiguration<TAB_Telefones>
    {
        public TAB_TelefonesMap()
        {
            // TABELA
            this.ToTable("TAB_Telefones");
            this.HasKey(s => s.Cod);

            // RELAÇÕES //
            this.HasMany(e => e.TAB_ProvedoresContatos).WithOptional(e => e.TAB_Telefones).HasForeignKey(e => e.CodTelefones).WillCascadeOnDelete(false);
        }
    }

    // TAB_ProdutosCodigoBarra
    internal class TAB_ProdutosCodigoBarraMap : EntityTypeConfiguration<TAB_ProdutosCodigoBarra>
    {
        /// <summary>
        /// No relationship is configured for TAB_ProdutosCodigoBarra in this file, so it gets only
        /// its table name and Cod key.
        /// </summary>
        public TAB_ProdutosCodigoBarraMap()
        {
            // TABELA
            this.ToTable("TAB_ProdutosCodigoBarra");
            this.HasKey(s => s.Cod);
        }
    }
}
