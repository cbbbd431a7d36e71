/*
 * One service line of a document: the service type, retention base and amount, the vlrRetencaoSub
 * amount, main and additional non-retained amounts, the additional amount, and the vlrServicos15,
 * 20 and 25 values.
 */
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class DocumentosServicos : IEntidade
    {
        public DocumentosServicos() { }
        public string tipoServico { get; set; }
        public decimal vlrBaseRetencao { get; set; }
        public decimal vlrRetencao { get; set; }
        public decimal vlrRetencaoSub { get; set; }
        public decimal vlrNaoRetencaoPrincipal { get; set; }
        public decimal vlrServicos15 { get; set; }
        public decimal vlrServicos20 { get; set; }
        public decimal vlrServicos25 { get; set; }
        public decimal vlrAdicional { get; set; }
        public decimal vlrNaoRetencaoAdicional { get; set; }
    }
}
