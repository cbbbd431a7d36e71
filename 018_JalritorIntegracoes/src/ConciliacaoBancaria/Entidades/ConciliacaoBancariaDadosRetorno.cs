/*
 * One normalized statement row; every field is text, and the Sicoob converter negates Valor for
 * debits and sets Saldo to "0".
 */
namespace Jalritor.Integracoes.ConciliacaoBancaria.Entidades
{
    public class ConciliacaoBancariaDadosRetorno
    {
        public string Id { get; set; }
        public string Data { get; set; }
        public string Historico { get; set; }
        public string Documento { get; set; }
        public string Tipo { get; set; }
        public string Saldo { get; set; }
        public string Valor { get; set; }
    }
}
