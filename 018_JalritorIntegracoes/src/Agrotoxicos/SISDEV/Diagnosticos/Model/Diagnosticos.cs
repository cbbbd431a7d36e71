/*
 * Item of the /praga/list response: id, nome and nomeComum.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Diagnosticos.Model
{
    class Diagnosticos
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string nomeComum { get; set; }
    }
}
