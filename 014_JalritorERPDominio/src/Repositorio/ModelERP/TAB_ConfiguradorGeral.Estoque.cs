// Members of TAB_ConfiguradorGeral that the stock rules and the stock and purchase reports read, written
// from those users; the map leaves the columns to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public bool? AnalizarPorEmpresaAuxiliarCompras { get; set; }
        public byte? MostrarQuantidadeEmbalagemAuxiliarCompras { get; set; }
        public byte? MostrarPesoResumoProdutosRelatorioMovimentacoes { get; set; }
        public byte? NumeroCasasDecimaisValor { get; set; }

        /// <summary>
        /// Whether the stock type (1 to 15) is in use, that is, has a name.
        /// </summary>
        public bool VerificaSeTipoEstoqueExiste(int tipoEstoque)
        {
            string[] nomes = { TipoEstoque1, TipoEstoque2, TipoEstoque3, TipoEstoque4, TipoEstoque5, TipoEstoque6, TipoEstoque7, TipoEstoque8, TipoEstoque9, TipoEstoque10, TipoEstoque11, TipoEstoque12, TipoEstoque13, TipoEstoque14, TipoEstoque15 };
            return tipoEstoque >= 1 && tipoEstoque <= nomes.Length && !string.IsNullOrWhiteSpace(nomes[tipoEstoque - 1]);
        }

        /// <summary>
        /// Whether the stock type (1 to 15) keeps its stock per client ("S" in TipoEstoqueNCli).
        /// </summary>
        public bool TipoEstoqueControlaCliente(int tipoEstoque)
        {
            string[] controlaCliente = { TipoEstoque1Cli, TipoEstoque2Cli, TipoEstoque3Cli, TipoEstoque4Cli, TipoEstoque5Cli, TipoEstoque6Cli, TipoEstoque7Cli, TipoEstoque8Cli, TipoEstoque9Cli, TipoEstoque10Cli, TipoEstoque11Cli, TipoEstoque12Cli, TipoEstoque13Cli, TipoEstoque14Cli, TipoEstoque15Cli };
            return tipoEstoque >= 1 && tipoEstoque <= controlaCliente.Length && controlaCliente[tipoEstoque - 1] == "S";
        }
    }
}
