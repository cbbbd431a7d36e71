/*
 * Fluent Entity Framework 6 configurations that tie each entity class to its SQL table, name its
 * primary key and set up one-to-many links and decimal precision. Each class does all its work in
 * its constructor, which lands in the model only once an instance is registered with the model
 * builder. The configurations share no state, so they can be registered in any order. Every
 * relationship here is configured from the "one" side and turns cascade delete off, so removing a
 * parent row never removes its child rows.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesLocaisAplicacaoMap: EntityTypeConfiguration<TAB_ClientesLocaisAplicacao> {
        public TAB_ClientesLocaisAplicacaoMap() {
            // Naming the table here stops EF6's pluralizing convention from mapping the entity to
            // a different table name.
            this.ToTable("TAB_ClientesLocaisAplicacao");
            // EF6 only finds a key by convention for a property named Id or TypeNameId, so a key
            // called Cod must be declared or model building fails.
            this.HasKey(s => s.Cod);
            // WithOptional makes CodClientesLocaisAplicacao a nullable foreign key, so a row of
            // that collection's type may have no location. With cascade off, deleting a location
            // that rows still point to fails in the database, unless those rows are loaded, in
            // which case EF6 sets their key to null.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomica).WithOptional(e => e.TAB_ClientesLocaisAplicacao).HasForeignKey(e => e.CodClientesLocaisAplicacao).WillCascadeOnDelete(false);
        }

    }
    
    internal class TAB_ConfiguradorCodigoBarrasEtiquetasMap: EntityTypeConfiguration<TAB_ConfiguradorCodigoBarrasEtiquetas> {
        public TAB_ConfiguradorCodigoBarrasEtiquetasMap() {
            this.ToTable("TAB_ConfiguradorCodigoBarrasEtiquetas");
            this.HasKey(s => s.Cod);
            // The same optional, non-cascading pattern: label layout rows keep a nullable
            // CodConfiguradorCodigoBarrasEtiquetas, and deleting the parent does not delete them.
            this.HasMany(e => e.TAB_EtiquetasLayoutsConfiguracoes).WithOptional(e => e.TAB_ConfiguradorCodigoBarrasEtiquetas).HasForeignKey(e => e.CodConfiguradorCodigoBarrasEtiquetas).WillCascadeOnDelete(false);
        }

    }
    
    /// <summary>
    /// One provider row is referenced by seven child tables, each through its own
    /// CodConfiguradorProvedores column, so its delete behaviour depends on all seven links at
    /// once.
    /// </summary>
    internal class TAB_ConfiguradorProvedoresMap: EntityTypeConfiguration<TAB_ConfiguradorProvedores> {
        public TAB_ConfiguradorProvedoresMap() {
            this.ToTable("TAB_ConfiguradorProvedores");
            this.HasKey(s => s.Cod);
            // Optional links like this one allow a null provider key in the child table.
            this.HasMany(e => e.TAB_ConfiguradorEnvioMensagem).WithOptional(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiro).WithOptional(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagens).WithOptional(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            // WithRequired makes the foreign key non-nullable here and in the next line. Template
            // rows can't exist without a provider, and with cascade off a provider that still has
            // templates can't be deleted until they are removed or moved.
            this.HasMany(e => e.TAB_TemplatesMensagensProvedores).WithRequired(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_TemplatesMensagens).WithRequired(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_MensagensProvedores).WithOptional(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_AssinaturasEletronicasConfiguracoesMensagens).WithOptional(e => e.TAB_ConfiguradorProvedores).HasForeignKey(e => e.CodConfiguradorProvedores).WillCascadeOnDelete(false);
        }

    }
    
    internal class TAB_ECommerceEmpresasEstoquePortalMap: EntityTypeConfiguration<TAB_ECommerceEmpresasEstoquePortal> {
        public TAB_ECommerceEmpresasEstoquePortalMap() {
            this.ToTable("TAB_ECommerceEmpresasEstoquePortal");
            // Only the table and key are configured, so column names and types follow EF6
            // conventions.
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_EFDICMS_1601Map: EntityTypeConfiguration<TAB_EFDICMS_1601> {
        public TAB_EFDICMS_1601Map() {
            this.ToTable("TAB_EFDICMS_1601");
            this.HasKey(s => s.Cod);
            // HasColumnType("money") fixes the SQL Server store type for these three values, next
            // to the stated precision of 20 and scale of 2.
            this.Property(s => s.ValorBrutoVendas).HasPrecision(20, 2).HasColumnType("money");
            this.Property(s => s.ValorBrutoPrestacaoServico).HasPrecision(20, 2).HasColumnType("money");
            this.Property(s => s.ValorTotalOutros).HasPrecision(20, 2).HasColumnType("money");
        }

    }
    
    internal class TAB_FinanceiroBancosCaixaCegoMap: EntityTypeConfiguration<TAB_FinanceiroBancosCaixaCego> {
        public TAB_FinanceiroBancosCaixaCegoMap() {
            this.ToTable("TAB_FinanceiroBancosCaixaCego");
            this.HasKey(x => x.Cod);
            // Precision 15 and scale 2 leave 13 digits before the point, so each cash amount can
            // reach 9999999999999.99. A value such as 10.005 keeps only two decimals.
            this.Property(x => x.ValorDinheiro).HasPrecision(15, 2);
            this.Property(x => x.ValorCheque).HasPrecision(15, 2);
            this.Property(x => x.ValorCartaoDebito).HasPrecision(15, 2);
            this.Property(x => x.ValorCartaoCredito).HasPrecision(15, 2);
            this.Property(x => x.ValorBoleto).HasPrecision(15, 2);
            this.Property(x => x.ValorAPrazo).HasPrecision(15, 2);
            this.Property(x => x.ValorPix).HasPrecision(15, 2);
        }

    }
    
    internal class TAB_GraosMedidorUmidadeMap: EntityTypeConfiguration<TAB_GraosMedidorUmidade> {
        public TAB_GraosMedidorUmidadeMap() {
            this.ToTable("TAB_GraosMedidorUmidade");
            this.HasKey(s => s.Cod);
            // Scale tickets may have no moisture meter, because the key is optional.
            this.HasMany(e => e.TAB_GraosBalanca).WithOptional(e => e.TAB_GraosMedidorUmidade).HasForeignKey(e => e.CodGraosMedidorUmidade).WillCascadeOnDelete(false);
            // Each percentage row must belong to a meter, and a meter that still has percentage
            // rows can't be deleted.
            this.HasMany(e => e.TAB_GraosMedidorUmidadePercentuais).WithRequired(e => e.TAB_GraosMedidorUmidade).HasForeignKey(e => e.CodGraosMedidorUmidade).WillCascadeOnDelete(false);
        }

    }
    
    internal class TAB_GraosMedidorUmidadePercentuaisMap: EntityTypeConfiguration<TAB_GraosMedidorUmidadePercentuais> {
        public TAB_GraosMedidorUmidadePercentuaisMap() {
            this.ToTable("TAB_GraosMedidorUmidadePercentuais");
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_ClientesVisitasImagensMap: EntityTypeConfiguration<TAB_ClientesVisitasImagens> {
        public TAB_ClientesVisitasImagensMap() {
            this.ToTable("TAB_ClientesVisitasImagens");
            this.HasKey(x => x.Cod);
            // Precision 9 with scale 6 leaves three digits before the point, so -23.550520 fits
            // and any value from -999.999999 to 999.999999 can be stored.
            this.Property(x => x.Latitude).HasPrecision(9, 6);
            this.Property(x => x.Longitude).HasPrecision(9, 6);
        }

    }
    
    internal class TAB_IndicadoresNewDashboardsOrdemMap: EntityTypeConfiguration<TAB_IndicadoresNewDashboardsOrdem> {
        public TAB_IndicadoresNewDashboardsOrdemMap() {
            this.ToTable("TAB_IndicadoresNewDashboardsOrdem");
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_IndicadoresNewRepositorioMetasAgrupamentosMap: EntityTypeConfiguration<TAB_IndicadoresNewRepositorioMetasAgrupamentos> {
        public TAB_IndicadoresNewRepositorioMetasAgrupamentosMap() {
            this.ToTable("TAB_IndicadoresNewRepositorioMetasAgrupamentos");
            this.HasKey(s => s.Cod);
            // Goal value rows may have no grouping, and deleting a grouping leaves them in place.
            this.HasMany(e => e.TAB_IndicadoresNewRepositorioMetasValores).WithOptional(e => e.TAB_IndicadoresNewRepositorioMetasAgrupamentos).HasForeignKey(e => e.CodIndicadoresNewRepositorioMetasAgrupamentos).WillCascadeOnDelete(false);
        }

    }
    

    
    internal class TAB_NotasDestinadasMap: EntityTypeConfiguration<TAB_NotasDestinadas> {
        public TAB_NotasDestinadasMap() {
            this.ToTable("TAB_NotasDestinadas");
            this.HasKey(s => s.Cod);
            // The total allows 13 integer digits and 2 decimals, like the other (15, 2) amounts.
            this.Property(e => e.ValorTotal).HasPrecision(15, 2);
        }

    }
    
    internal class TAB_ECommerceUsuariosTesteMap: EntityTypeConfiguration<TAB_ECommerceUsuariosTeste> {
        public TAB_ECommerceUsuariosTesteMap() {
            this.ToTable("TAB_ECommerceUsuariosTeste");
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_OrdensServicosNewCheckListObjetosMap: EntityTypeConfiguration<TAB_OrdensServicosNewCheckListObjetos> {
        public TAB_OrdensServicosNewCheckListObjetosMap() {
            this.ToTable("TAB_OrdensServicosNewCheckListObjetos");
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_PedidosInteracoesMap : EntityTypeConfiguration<TAB_PedidosInteracoes>
    {
        public TAB_PedidosInteracoesMap()
        {
            this.ToTable("TAB_PedidosInteracoes");
            this.HasKey(s => s.Cod);
        }

    }

    internal class TAB_ConfiguradorFreteMap : EntityTypeConfiguration<TAB_ConfiguradorFrete>
    {
        public TAB_ConfiguradorFreteMap()
        {
            this.ToTable("TAB_ConfiguradorFrete");
            this.HasKey(s => s.Cod);
            // These three values use precision 19 and scale 4, so amounts keep four decimals, for
            // example 12.3456.
            this.Property(e => e.IntervaloInicialValor).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.IntervaloFinalValor).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
        }

    }

    internal class TAB_EcommerceStatusIntegracaoMap: EntityTypeConfiguration<TAB_EcommerceStatusIntegracao> {
        public TAB_EcommerceStatusIntegracaoMap() {
            this.ToTable("TAB_EcommerceStatusIntegracao");
            // Only the table name and the Cod key are mapped.
            this.HasKey(s => s.Cod);
        }
    }
   
    internal class TAB_ErrosMap: EntityTypeConfiguration<TAB_Erros> {
        public TAB_ErrosMap() {
            this.ToTable("TAB_Erros");
            // Only the table name and the Cod key are mapped.
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_GeradorRelatoriosArquivosSQLsMap: EntityTypeConfiguration<TAB_GeradorRelatoriosArquivosSQLs> {
        public TAB_GeradorRelatoriosArquivosSQLsMap() {
            this.ToTable("TAB_GeradorRelatoriosArquivosSQLs");
            // Only the table name and the Cod key are mapped.
            this.HasKey(s => s.Cod);
        }

    }
    internal class TAB_FinanceiroDreItensMap: EntityTypeConfiguration<TAB_FinanceiroDreItens> {
        public TAB_FinanceiroDreItensMap() {
            this.ToTable("TAB_FinanceiroDreItens");
            // Only the table name and the Cod key are mapped.
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_EcommerceCategoriasMap: EntityTypeConfiguration<TAB_EcommerceCategorias> {
        public TAB_EcommerceCategoriasMap() {
            this.ToTable("TAB_EcommerceCategorias");
            this.HasKey(s => s.Cod);
            // Products may have no e-commerce category. Deleting a category that products still
            // reference isn't cascaded to those products.
            this.HasMany(e => e.TAB_ProdutosECommerce).WithOptional(e => e.TAB_EcommerceCategorias).HasForeignKey(e => e.CodEcommerceCategorias).WillCascadeOnDelete(false);
        }

    }
    
    internal class TAB_CidadesCulturasMap: EntityTypeConfiguration<TAB_CidadesCulturas> {
        public TAB_CidadesCulturasMap() {
            this.ToTable("TAB_CidadesCulturas");
            // Only the table name and the Cod key are mapped.
            this.HasKey(s => s.Cod);
        }

    }
    
    internal class TAB_ClientesAreasMap: EntityTypeConfiguration<TAB_ClientesAreas> {
        public TAB_ClientesAreasMap() {
            this.ToTable("TAB_ClientesAreas");
            this.HasKey(s => s.Cod);
            // Area and productivity take (15, 2), the same range as the money amounts above.
            this.Property(e => e.Area).HasPrecision(15, 2);
            this.Property(e => e.Produtividade).HasPrecision(15, 2);
            // Scale 2 with precision 5 caps these percentages at 999.99, so 100.00 fits with room
            // to spare.
            this.Property(e => e.PercentualPotencial).HasPrecision(5, 2);
            this.Property(e => e.PercentualExplorarRecebimentoGraos).HasPrecision(5, 2);
            // These later area and quantity values use (15, 2) again.
            this.Property(e => e.AreaGlobalIE).HasPrecision(15, 2);
            this.Property(e => e.AreaIrrigada).HasPrecision(15, 2);
            this.Property(e => e.QuantidadeSCArrendamento).HasPrecision(15, 2);
        }
    }
    
    internal class TAB_ClientesAtividadesMap: EntityTypeConfiguration<TAB_ClientesAtividades> {
        public TAB_ClientesAtividadesMap() {
            this.ToTable("TAB_ClientesAtividades");
            this.HasKey(s => s.Cod);
            // The required link uses CodAtividades as its foreign key column on the integration
            // rows, not a column named after the whole parent class. An integration row can't
            // exist without its activity.
            this.HasMany(e => e.TAB_ClientesAtividadesIntegracoes).WithRequired(e => e.TAB_ClientesAtividades).HasForeignKey(e => e.CodAtividades).WillCascadeOnDelete(false);
        }

    }
    /// <summary>
    /// This configuration is public, unlike the others, so code outside the assembly can see it.
    /// </summary>
    public class TAB_ClientesCategoriaMap: EntityTypeConfiguration<TAB_ClientesCategoria> {
        public TAB_ClientesCategoriaMap() {
            this.ToTable("TAB_ClientesCategoria");
            this.HasKey(x => x.Cod);
            // Each price-table rule must reference a client category, and a category still used by
            // rules can't be deleted.
            this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente).WithRequired(e => e.TAB_ClientesCategoria).HasForeignKey(e => e.CodClientesCategoria).WillCascadeOnDelete(false);
        }

    }

}
