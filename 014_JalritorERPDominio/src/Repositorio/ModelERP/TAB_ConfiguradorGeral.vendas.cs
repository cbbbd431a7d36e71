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
    }
}
