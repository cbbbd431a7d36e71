/*
 * Holds customer attributes read during a calculation and has no behaviour of its own; Venda
 * creates an empty instance, so its Cliente is not null unless a caller assigns null.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class Cliente
    {
        public int Cod { get; set; }
        public TipoPessoa TipoPessoa { get; set; }
        public string InscricaoEstadual { get; set; }
        public bool ConsumidorFinal { get; set; }
        public bool ContribuinteICMS { get; set; }
        public int CodClienteAtividadeFiscal { get; set; }
        public RegimeCliente Regime { get; set; }
        public string Estado { get; set; }
        public decimal AliquotaISSQNCidade { get; set; }
        public decimal AliquotaIRRF { get; set; }
    }
}
