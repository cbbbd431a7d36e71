/*
 * A document number split into three int parts: cpfCnpj, filial and controle.
 */
namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   public  class CpfCnpj
    {
        public int cpfCnpj { get; set; }
        public int filial { get; set; }
        public int controle { get; set; }
    }
}
