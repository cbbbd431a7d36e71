/*
 * Item of the /especie/list response: id, scientific name and common name.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Culturas.Model
{
    class Culturas
    {
        public int id { get; set; }
        public string nomeCientifico { get; set; }
        public string nomeComum { get; set; }
    }
}
