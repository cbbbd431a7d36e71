/*
 * Plain data row pairing a CodNotas key with a Descricao text and a decimal Valor.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    public class MV_MovimentacoesCentroCusto
    {
        public int CodNotas { get; set; }
        public string Descricao { get; set; }
        public decimal Valor { get; set; }
    }
}
