/*
 * Holds one special-authorization credit, written with Sequencia, Identificacao and Origem
 * zero-padded to 3, 15 and 2.
 */
namespace Jalritor.DIME.Entidade
{
    public class CreditosAutorizacoesEspeciais
    {
        public string Registro { get; set; } = "46";
        public string Quadro { get; set; } = "46";
        public int Sequencia { get; set; }
        public string Identificacao { get; set; }
        public decimal Valor { get; set; }
        public string Origem { get; set; }
    }
}
