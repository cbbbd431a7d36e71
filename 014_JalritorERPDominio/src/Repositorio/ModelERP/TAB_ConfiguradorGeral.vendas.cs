namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>Keeps the XML files returned by the query of notes addressed to the companies.</summary>
        public bool? SalvarArquivosXMLsConsultaNotasDestinadas { get; set; }

        // Settings of the sales tax calculation.
        public bool? SolicitarCFOPProduto { get; set; }
        public bool? CalcularDIFALApenasClientesNaoContribuintesICMS { get; set; }
        public bool? TipoReducaoBaseCalculoST { get; set; }
        public ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual? ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual { get; set; }

        // Settings of the sales panel (Relatorios/Gerencial/Vendas).
        /// <summary>Weights come from the lots of the items (VIEW_NotasItensPesos).</summary>
        public bool? CalcularPesoPorLote { get; set; }
        /// <summary>The panel adds the taxes named in CamposImpostosRelatorios ("|"-separated columns of V_Notas).</summary>
        public bool? ConsiderarImpostosRelatorios { get; set; }
        public string CamposImpostosRelatorios { get; set; }
        /// <summary>Sellers the sellers panel shows to a user without the full view: 2 those of the employees the user may see.</summary>
        public byte? MostrarPercentualRepresentatividadeVendedorFaturamento { get; set; }

        // Settings of the delivery order (Relatorios/OrdemEntrega).
        /// <summary>Title of the delivery order; empty: "Ordem de Entrega" (or "Recebimento de Mercadoria" for entries).</summary>
        public string DescricaoOrdem { get; set; }
        /// <summary>Copies printed of each delivery order (0: one).</summary>
        public int? ViasOrdemEntrega { get; set; }
        /// <summary>Message of the delivery orders of a company that has none of its own.</summary>
        public string MsgOrdemEntrega { get; set; }
        public bool? ImprimirDadosEmpresaOrdemEntrega { get; set; }
        public bool? NaoImprimirLocalAssinaturaOrdemEntrega { get; set; }
        public bool? ImprimirMarcaOrdemEntrega { get; set; }
        public bool? ImprimirCodigoBarraOrdemEntrega { get; set; }
        public bool? ImprimirPesoOrdemEntrega { get; set; }
        /// <summary>Marks with "*" the items sold below the table price.</summary>
        public bool? ImprimirMarcacaoProdutoValorMenorTabelaPreco { get; set; }
        /// <summary>Prints the boletos' bar codes (any value above 0).</summary>
        public byte? GerarCBOrdemEntrega { get; set; }
        /// <summary>A UtilizaFormasPagamento value.</summary>
        public byte? UtilizaFormasPagamento { get; set; }
    }
}
