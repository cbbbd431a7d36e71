using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// One product of the movements report: its quantity and value over the period.
    /// </summary>
    [Serializable]
    public class MV_MovimentacoesProdutos
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string Referencia { get; set; }
        public string NCM { get; set; }
        public string Unidade { get; set; }
        public string Categoria { get; set; }
        public string GrupoSimilaridade { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Valor { get; set; }
        public bool TemLoteGrade { get; set; }
    }
}
