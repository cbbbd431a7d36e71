/*
 * Plain row for one lot or grade entry of a note item, linked by CodNotasItens and
 * CodNotasItensLote. It carries a decimal quantity, product id and grade line and column labels.
 * OrdemLinha and OrdemColuna are nullable ints, so they must be checked before use.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_MovimentacoesLotes
    {
        public string Lote { get; set; }
        public string Grade { get; set; }
        public string TipoGrade { get; set; }
        public int? OrdemLinha { get; set; }
        public int? OrdemColuna { get; set; }
        public string Linha { get; set; }
        public string Coluna { get; set; }
        public int CodNotasItens { get; set; }
        public int CodNotasItensLote { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        public string GradeLote { get; set; }
        public int CodProdutos { get; set; }
    }
}
