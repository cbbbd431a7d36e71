using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.PautaFiscalICMSST
{
    /// <summary>
    /// Enumerador para a modalidade de cálculo do ICMS ST
    /// </summary>
    public enum ModalidadeCalculo
    {
        /// <summary>
        /// Prevalecerá o maior valor do cálculo padrão e o cálculo pela pauta do estado
        /// </summary>
        [Description("Prevalecer o Maior Valor")]
        MaiorValor = 1,
        /// <summary>
        /// O cálculo será realizado baseado no valor da pauta para o Estado
        /// </summary>
        [Description("Prevalecer o Preço da Pauta")]
        ValorPauta = 2

    }
}
