/*
 * Text values of a case's options, parsed from the case JSON. RetornaItemLivro copies eight of
 * them; GravaçãoaLasernaFrente, GravaçãoaLaserFrenteeVerso and OpçãodeMadeira are not copied.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class OpcionaisEstojo
    {
        public string GravaçãoaLasernoVerso { get; set; }
        public string Acabamento { get; set; }
        public string EncaixedePendrive { get; set; }
        public string EncaixedoSegundoÁlbum { get; set; }
        public string Osegundoálbumtem { get; set; }
        public string Revestimento { get; set; }
        public string Pezinho { get; set; }
        public string NichosLaterais { get; set; }
        public string GravaçãoaLasernaFrente { get; set; }
        public string GravaçãoaLaserFrenteeVerso { get; set; }
        public string OpçãodeMadeira { get; set; }

    }
}
