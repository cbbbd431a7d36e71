/*
 * Holds an alternate delivery address for an Entrega, with its own address and customer codes.
 * Every field is a string and starts null.
 */
namespace Jalritor.Integracoes.Fusion.Model
{
    class EntregaEnd
    {
        public string uf { get; set; }
        public string cidade { get; set; }
        public string bairro { get; set; }
        public string end { get; set; }
        public string num_end { get; set; }
        public string cep { get; set; }
        public string ref_entrega { get; set; }
        public string cod_end_erp { get; set; }
        public string cod_cli_erp { get; set; }
    }
}
