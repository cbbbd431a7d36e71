/*
 * Holds the data for opening or closing a 4000-series period: the responsible person's name, CPF,
 * phone and e-mail, an indicative value, and the results returned for the event.
 */
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util;

namespace Jalritor.EFDReinf.Entidade
{
    public class AberturaFechamento4000
    {
        public string ID { get; set; }
        public Retornos retEventos;
        public string Responsavel_Nome { get; set; }
        public string Responsavel_CPF { get; set; }
        public string Responsavel_Telefone { get; set; }
        public string Responsavel_Email { get; set; }
        public IndicativoAberturaFechamento Indicativo { get; set; }
    }
}
