/*
 * Maps the client entity onto the TAB_Clientes table for Entity Framework 6. It sets the table
 * name and primary key, the SQL type and precision of the numeric columns, and every one-to-many
 * relationship in which a client row is the principal end. All of this happens in the constructor,
 * through the fluent calls inherited from EntityTypeConfiguration. None of it takes effect until
 * an instance is added to a model builder's configurations, and EF builds the model from it once,
 * when the model is first needed.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade;
using Jalritor.ERP.Dominio.Repositorio.ModelSellOut;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Internal, so only code inside this assembly can create and register this configuration.
    /// </summary>
    internal class TAB_ClientesMap : EntityTypeConfiguration<TAB_Clientes>
    {
        public TAB_ClientesMap()
        {
            // Pins the physical table name so that EF's naming conventions for the class cannot
            // change it.
            ToTable("TAB_Clientes");

            // Cod does not match EF's key convention (Id or type name plus Id). Without this call,
            // model validation fails with no key defined for the entity.
            HasKey(s => s.Cod);

            // decimal(9,6) allows 3 integer digits and 6 fractional digits. For example,
            // -23.550520 fits, and so does any longitude up to ±180.
            Property(e => e.Latitude).HasPrecision(9, 6).HasColumnType("decimal");
            Property(e => e.Longitude).HasPrecision(9, 6).HasColumnType("decimal");
            // SQL Server money has a fixed range and four decimals, so precision 19,4 just matches
            // that storage. A value such as 1500.12345 keeps only four decimal places.
            Property(e => e.LimiteCredito).HasPrecision(19, 4).HasColumnType("money");
            // decimal(15,2) leaves 13 digits before the decimal point and stores cents.
            Property(e => e.ValorDespesasAcessoriasNotaFiscal).HasPrecision(15, 2).HasColumnType("decimal");
            // Scale 0 allows whole numbers only, from -9999 to 9999.
            Property(e => e.ToleranciaAtrazoTitulos).HasPrecision(4, 0).HasColumnType("decimal");
            // decimal(5,2) tops out at 999.99.
            Property(e => e.AliquotaIRRF).HasPrecision(5, 2).HasColumnType("decimal");
            Property(e => e.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
            // Caps the column at 9 characters, so a longer value fails EF validation or the
            // database insert.
            Property(x => x.InscricaoSuframa).HasMaxLength(9);
            // decimal(4,2) allows at most 99.99, so a value of 100 does not fit.
            Property(e => e.PercentualDescontoFinanceiro).HasPrecision(4, 2).HasColumnType("decimal");

            // Each line below follows one pattern. WithRequired makes the dependent's foreign key
            // non-nullable, so every such row must point at an existing client. WithOptional makes
            // the key nullable. EF6 turns cascade delete on by default for required relationships,
            // and WillCascadeOnDelete(false) turns it off. A client that still has required
            // dependents therefore cannot be deleted until those rows are removed or reassigned.
            // Keeping cascade off also avoids SQL Server rejecting constraints for multiple
            // cascade paths, which tables holding several keys to clients would otherwise cause.
            HasMany(e => e.TAB_AurynClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesAreas).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // First optional relationship. If the loaded bank-data rows are tracked when their
            // client is deleted, EF sets their CodClientes to null. Rows that are not loaded are
            // left to the database constraint.
            HasMany(e => e.TAB_ClientesDadosBancarios).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesEmail).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesGrupoEconomico).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // This is a second relationship between the economic-group rows and clients, through
            // CodClientesGrupoEconomico. Naming both navigation pairs explicitly stops EF from
            // merging the two relationships or inventing an extra foreign key column.
            HasMany(e => e.TAB_ClientesGrupoEconomico_Grupo).WithRequired(e => e.TAB_Clientes_Grupo).HasForeignKey(e => e.CodClientesGrupoEconomico).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesFuncionarios).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesInscricoes).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesLimiteCreditoHistorico).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesLocaisAplicacao).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesOcorrencias).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesPontosFidelidade).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesProdutosPrecos).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesVeiculos).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesVisitas).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Visits also reference a client a second time, as a channel, through the nullable
            // CodClientesCanal.
            HasMany(e => e.TAB_ClientesVisitasCanal).WithOptional(e => e.TAB_ClientesCanal).HasForeignKey(e => e.CodClientesCanal).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesCpfCnpjAutorizadosDowloadDFe).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Comex processes hold five keys into this table. Exporter here and importer below are
            // required; buyer, agent and shipowner are optional.
            HasMany(e => e.TAB_ComexProcessos_CodExportador).WithRequired(e => e.TAB_Clientes_CodExportador).HasForeignKey(e => e.CodExportador).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Contatos).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ComexProcessos_CodImportador).WithRequired(e => e.TAB_Clientes_CodImportador).HasForeignKey(e => e.CodImportador).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ComexProcessos_CodComprador).WithOptional(e => e.TAB_Clientes_CodComprador).HasForeignKey(e => e.CodComprador).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ComexProcessos_CodAgente).WithOptional(e => e.TAB_Clientes_CodAgente).HasForeignKey(e => e.CodAgente).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Contratos).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_FinanceiroTitulos).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // The EFD ICMS 1601 rows require a paying client and may name an intermediary client
            // as well.
            HasMany(e => e.TAB_EFDICMS_1601_Pagamento).WithRequired(e => e.TAB_Clientes_Pagamento).HasForeignKey(e => e.CodClientesPagamento).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_EFDICMS_1601_Intermediador).WithOptional(e => e.TAB_Clientes_Intermediador).HasForeignKey(e => e.CodClientesIntermediador).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_FinanceiroRecibosPagamentosCartao).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Kardex).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Invoices must have a client through CodClientes and may also name a carrier client
            // through the nullable CodTransportadores.
            HasMany(e => e.TAB_Notas).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Notas_CodTransportador).WithOptional(e => e.TAB_Clientes_Transportador).HasForeignKey(e => e.CodTransportadores).WillCascadeOnDelete(false);
            // Cargo insurance rows may name a responsible client, and they must name an insurer
            // client through CodClientesSeguradora on the next line.
            HasMany(e => e.TAB_MDFeSeguroCarga_ResponsavelSeguro).WithOptional(e => e.TAB_Clientes_ResponsavelSeguro).HasForeignKey(e => e.CodClientesResponsavelSeguro).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_MDFeSeguroCarga).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientesSeguradora).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProvedoresContatos).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_OrdemCompraAcessoExterno).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_OrdensServicosNew).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_PedidosConfiguradorCopia).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProcessoClassificacaoSementes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProducoesSementes).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Seed production rows may also point at a client acting as laboratory, separate from
            // the optional CodClientes link above.
            HasMany(e => e.TAB_ProducoesSementesLaboratorio).WithOptional(e => e.TAB_ClientesLaboratorio).HasForeignKey(e => e.CodClientesLaboratorio).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProdutosEstoque).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProdutosFornecedores).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProdutosFornecedoresAssociar).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasEnvioDocumentosClientes).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasICMSClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasPisCofins).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasPisCofinsRetencao).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Romaneios).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_SigiClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // The required key here is CodClientesTecnicoResponsavel, even though the navigation
            // on the dependent is simply TAB_Clientes.
            HasMany(e => e.TAB_SementesTermosConformidade).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientesTecnicoResponsavel).WillCascadeOnDelete(false);
            // Phone rows link through a column named CodCadastro rather than CodClientes, and that
            // key is nullable.
            HasMany(e => e.TAB_Telefones).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodCadastro).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Objetos).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Every user CRM-account row must reference a client through CodContaCRM.
            HasMany(e => e.TAB_Usuarios_ContasCRM).WithRequired(e => e.TAB_Clientes_ContaCRM).HasForeignKey(e => e.CodContaCRM).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_OrdemCompraClientes).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // E-commerce rows reference a client through the nullable CodIntermediador.
            HasMany(e => e.TAB_ECommerce).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodIntermediador).WillCascadeOnDelete(false);
            // The relationships from here on map dependents whose types come from the other
            // namespaces imported at the top of the file.
            HasMany(e => e.agrotoxico_TAB_ReceitaAgronomica).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ClientesECommerce).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.rastreabilidade_TAB_InscricoesCampos).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Inspection reports require a client in the role stored as
            // CodClientesResponsavelTecnico.
            HasMany(e => e.rastreabilidade_TAB_LaudosVistorias).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientesResponsavelTecnico).WillCascadeOnDelete(false);
            HasMany(e => e.sellout_TAB_ProdutosEstoqueClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            Property(x => x.InscricaoSuframa).HasMaxLength(9);
            HasMany(e => e.crm_TAB_BibliotecaConteudo).WithOptional(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.crm_TAB_Projetos).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Fleet route points must each reference a client through CodClientes.
            HasMany(e => e.frota_TAB_Rotas_PontosClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoClientes).WithRequired(e => e.TAB_Clientes).HasForeignKey(e => e.CodClientes).WillCascadeOnDelete(false);
            // Last of the five comex links, optional through CodArmador. Like the others, it keeps
            // cascade off so that deleting a client never removes processes.
            HasMany(e => e.TAB_ComexProcessos_CodArmador).WithOptional(e => e.TAB_Clientes_CodArmador).HasForeignKey(e => e.CodArmador).WillCascadeOnDelete(false);
        }
    }
}
