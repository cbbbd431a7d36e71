using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    /// <summary>
    /// Ordenação para resumo de grades
    /// </summary>
    public enum OrdemResumoGrades
    {
        /// <summary>
        /// Sort key for the grade summary: by description or by quantity.
        /// </summary>
        [Description("Descrição")]
        Descricao = 1,
        [Description("Quantidade")]
        Quantidade = 2
    }

}
