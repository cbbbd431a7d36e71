using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties
{
    /// <summary>
    /// Enumerador de tipo de Entrada ou Saída
    /// </summary>
    public enum TipoEntradaSaida
    {
        /// <summary>
        /// Direction of the royalties document; zero is Entrada.
        /// </summary>
        [Description("Entrada")]
        Entrada = 0,
        [Description("Saida")]
        Saida = 1
    }
}
