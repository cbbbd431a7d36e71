using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Quantity and value summed per grid cell (grade, row and column).
    /// </summary>
    [Serializable]
    public class MV_ResumoGrades
    {
        public string Grade { get; set; }
        public string Linha { get; set; }
        public string Coluna { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Valor { get; set; }
    }
}
