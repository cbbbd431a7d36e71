/*
 * Property record from the CPF/CNPJ lookup. IntegrarLocalidades uses only id, nome and municipio,
 * and the coordinates may be null.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Localidades.Model {
    public class Localidade {
        public int id { get; set; }
        public string codigo { get; set; }
        public string nome { get; set; }
        public string municipio { get; set; }
        public string viaAcesso { get; set; }
        public decimal? latitude { get; set; }
        public decimal? longitude { get; set; }
    }
}
