/*
 * A retention rule linking company, customer, operation and NCM to PIS and Cofins retention rates
 * and a message; it holds no matching logic itself.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class RegraPisCofinsRetencao
    {
        public int Cod { get; set; }
        public int CodEmpresa { get; set; }
        public int CodCliente { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NCM { get; set; }
        public decimal AliquotaRetencaoPis { get; set; }
        public decimal AliquotaRetencaoCofins { get; set; }
        public string Mensagem { get; set; }
    }
}
