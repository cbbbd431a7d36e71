using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Value summed per price table.
    /// </summary>
    [Serializable]
    public class MV_ResumoTabelaPreco
    {
        public int CodProdutosPrecosTipos { get; set; }
        public string TabelaPreco { get; set; }
        public decimal Valor { get; set; }
    }
}
