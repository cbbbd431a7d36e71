using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    /// <summary>
    /// Enumerador de tipo de Entrada ou Saída
    /// </summary>
    public enum TipoEntradaSaida
    {
        /// <summary>
        /// Direction of the Funrural/Senar document; zero is Entrada.
        /// </summary>
        [Description("Entrada")]
        Entrada = 0,
        [Description("Saida")]
        Saida = 1
    }
}
