// Members of TAB_ConfiguradorGeral that the web host's start-up and the API controllers read; the
// map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// Whether the web communication manager (printing and TEF through SignalR) is used.
        /// </summary>
        public bool? UtilizarGerenciadorComunicacaoWeb { get; set; }

        /// <summary>
        /// Serial of the installation's licence.
        /// </summary>
        public string Serial { get; set; }

        /// <summary>
        /// The customer a sale without a named customer (the final consumer) is recorded on.
        /// </summary>
        public int? CodClientesConsumidorFinal { get; set; }

        /// <summary>
        /// The companies (codes separated by commas) whose stock the mobile orders read; empty
        /// means the user's own companies.
        /// </summary>
        public string CodEmpresasIntegracaoEstoquePedidosMobile { get; set; }

        /// <summary>
        /// Which sellers' titles and invoices the mobile app lists.
        /// </summary>
        public TipoFiltroVendedoresMobile? TipoFiltroTitulosVendedoresMobile { get; set; }
        public TipoFiltroVendedoresMobile? TipoFiltroNotasVendedoresMobile { get; set; }

        // The fifteen stock-type slots: a description (empty: the slot is unused), "S" when the
        // stock is kept per customer, and whether it is kept per grid/lot.
        public string TipoEstoque1 { get; set; }
        public string TipoEstoque1Cli { get; set; }
        public bool? TipoEstoque1ControlarGradeLote { get; set; }
        public string TipoEstoque2 { get; set; }
        public string TipoEstoque2Cli { get; set; }
        public bool? TipoEstoque2ControlarGradeLote { get; set; }
        public string TipoEstoque3 { get; set; }
        public string TipoEstoque3Cli { get; set; }
        public bool? TipoEstoque3ControlarGradeLote { get; set; }
        public string TipoEstoque4 { get; set; }
        public string TipoEstoque4Cli { get; set; }
        public bool? TipoEstoque4ControlarGradeLote { get; set; }
        public string TipoEstoque5 { get; set; }
        public string TipoEstoque5Cli { get; set; }
        public bool? TipoEstoque5ControlarGradeLote { get; set; }
        public string TipoEstoque6 { get; set; }
        public string TipoEstoque6Cli { get; set; }
        public bool? TipoEstoque6ControlarGradeLote { get; set; }
        public string TipoEstoque7 { get; set; }
        public string TipoEstoque7Cli { get; set; }
        public bool? TipoEstoque7ControlarGradeLote { get; set; }
        public string TipoEstoque8 { get; set; }
        public string TipoEstoque8Cli { get; set; }
        public bool? TipoEstoque8ControlarGradeLote { get; set; }
        public string TipoEstoque9 { get; set; }
        public string TipoEstoque9Cli { get; set; }
        public bool? TipoEstoque9ControlarGradeLote { get; set; }
        public string TipoEstoque10 { get; set; }
        public string TipoEstoque10Cli { get; set; }
        public bool? TipoEstoque10ControlarGradeLote { get; set; }
        public string TipoEstoque11 { get; set; }
        public string TipoEstoque11Cli { get; set; }
        public bool? TipoEstoque11ControlarGradeLote { get; set; }
        public string TipoEstoque12 { get; set; }
        public string TipoEstoque12Cli { get; set; }
        public bool? TipoEstoque12ControlarGradeLote { get; set; }
        public string TipoEstoque13 { get; set; }
        public string TipoEstoque13Cli { get; set; }
        public bool? TipoEstoque13ControlarGradeLote { get; set; }
        public string TipoEstoque14 { get; set; }
        public string TipoEstoque14Cli { get; set; }
        public bool? TipoEstoque14ControlarGradeLote { get; set; }
        public string TipoEstoque15 { get; set; }
        public string TipoEstoque15Cli { get; set; }
        public bool? TipoEstoque15ControlarGradeLote { get; set; }
    }
}
