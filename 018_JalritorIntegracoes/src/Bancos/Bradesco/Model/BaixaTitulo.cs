/*
 * Groups a title's identifiers with codigoBaixa; the lowercase property names are the names used
 * when serializing.
 */
namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   public  class BaixaTitulo
    {
        public CpfCnpj cpfCnpj { get; set; }
        public int produto { get; set; }
        public long negociacao { get; set; }
        public long nossoNumero { get; set; }
        public int sequencia { get; set; }
        public int codigoBaixa { get; set; }
    }
}
