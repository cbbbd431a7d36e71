/*
 * Shape of each listaEixos item when a /peso reply is read; only peso is numeric.
 */
namespace Jalritor.Integracoes.SaturnoSmart.Metodos.Peso.Entidades
{
    class Eixo
    {
        public string eixo { get; set; }
        public int peso { get; set; }
        public string qualidade { get; set; }
        public string tempo { get; set; }
        public string timestamp { get; set; }
    }
}
