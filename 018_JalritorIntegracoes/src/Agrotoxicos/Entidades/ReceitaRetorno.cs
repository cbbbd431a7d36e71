/*
 * Outcome of integrating one prescription, keyed by CodReceitaAgronomica. It holds flags for
 * integration and for cancellation, a reason text and the prescription number.
 */
namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    public class ReceitaRetorno
    {
        public int CodReceitaAgronomica { get; set; }
        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }
        public bool Integrado { get; set; }
        public bool IntegradoCancelamento { get; set; }
        public string Motivo { get; set; }
        public string NumeroReceita { get; set; }
    }
}
