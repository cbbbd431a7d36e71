/*
 * Plain property bag with no logic. NumeroSessao is a string here, whereas DadosVenda and
 * DadosCancelamento carry it as an int.
 */
namespace Jalritor.SAT.Entidades
{
    public class DadosAtualizarCfe
    {
        public int CodNota { get; set; }
        public string Chave { get; set; }
        public string AssinaturaQrCode { get; set; }
        public string XmlCancelamento { get; set; }
        public string XmlCfe { get; set; }
        public string Situacao { get; set; }
        public string NumeroSessao { get; set; }
    }
}
