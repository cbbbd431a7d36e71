/*
 * Fixed set of Estojo options held as strings; names like EncaixedoSegundoÁlbum keep accents and
 * run words together, so name-based matching must copy them exactly.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class OpcionaisEstojo
    {
        public string GravaçãoaLasernoVerso { get; set; }
        public string Acabamento { get; set; }
        public string EncaixedePendrive { get; set; }
        public string EncaixedoSegundoÁlbum { get; set; }
        public string Osegundoálbumtem { get; set; }
        public string Revestimento { get; set; }
        public string Pezinho { get; set; }
        public string NichosLaterais { get; set; }
    }
}
