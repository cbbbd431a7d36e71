/*
 * Holds the cost and average cost for one CodEmpresa; Produto keeps a list of these.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class ProdutoCusto
    {
        public ProdutoCusto() { }
        public int CodEmpresa { get; set; }


        public decimal Custo { get; set; }

        public decimal CustoMedio { get; set; }

    }
}
