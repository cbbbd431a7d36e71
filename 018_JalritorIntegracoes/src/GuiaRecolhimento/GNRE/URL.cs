using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;

namespace Jalritor.Integracoes.GuiaRecolhimento.GNRE
{
    public class URL
    {
        /// <summary>
        /// The portal's batch reception service; any environment other than Producao goes to the
        /// test portal.
        /// </summary>
        public static string PegarUrlRecepcaoLoteGNRE(Ambiente ambiente)
        {
            if (ambiente == Ambiente.Producao)
                return "https://www.gnre.pe.gov.br/gnreWS/services/GnreLoteRecepcao";
            else
                return "https://www.testegnre.pe.gov.br/gnreWS/services/GnreLoteRecepcao";
        }
    }
}
