/*
 * One locality from the SIGEN search response, holding its id, city name, IBGE code and name.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Localidades.Model
{
    internal class Localidade
    {
        public int idLocalidade { get; set; }
        public string nmMunicipio { get; set; }
        public int nrCodigoIBGE { get; set; }
        public string nmlocalidade { get; set; }
    }
}
