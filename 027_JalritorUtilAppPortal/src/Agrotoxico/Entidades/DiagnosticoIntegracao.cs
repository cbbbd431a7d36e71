/*
 * Integration entry of a Diagnostico. Unlike CulturaIntegracao and TipoAplicacaoIntegracao, its
 * CodigoIntegracao is a string.
 */
namespace Jalritor.Util.AppPortal.Agrotoxico.Entidades
{
    public class DiagnosticoIntegracao
    {
        public int TipoIntegracao { get; set; }
        public string CodigoIntegracao { get; set; }
        public string Descricao { get; set; }   
    }
}
