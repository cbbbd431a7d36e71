/*
 * Per-product summary row with a nullable CodProdutos and QuantidadeLiquida, a decimal ValorTotal,
 * and TipoNota and TemLoteGrade flags, with no logic.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_MovimentacoesResumoProdutos
    {
        public int? CodProdutos { get; set; }
        public string Produto { get; set; }
        public string NCM { get; set; }
        public string ProdutoGradeLote { get; set; }
        public bool TemLoteGrade { get; set; }
        public bool TipoNota { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal? QuantidadeLiquida { get; set; }
    }
}
