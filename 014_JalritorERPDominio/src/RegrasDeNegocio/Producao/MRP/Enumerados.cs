using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Producao.MRP
{
    /// <summary>
    /// Especifica os tipos de análise a ser escolhida quando no método de produção é escolhido mix.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// Especifica o tipo de análise a ser realizada em um método de produção
        /// </summary>
        public enum TipoProducaoMix
        {
            /// <summary>
            /// Habilitar os inputs para o usuario informar as quantidades de produtos a serem produzidos 
            /// </summary>
            [Description("Nova Análise")]
            NovaAnalise = 1,
            /// <summary>
            /// Usar status das quantidades em estoque para gerar o plano de produção.
            /// </summary>
            [Description("Análise Baseada Matéria-Prima")]
            AnaliseBaseadaMateriaPrima = 2,
        }
    }
}
