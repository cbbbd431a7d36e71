// Layout classes of the official CT-e 4.00 correction letter event schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.CTe_4_00.evCCeCTe_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("evCCeCTe", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class evCCeCTe
    {
        /// <summary>
        /// descEvento has one member, so its default already serializes as the correction letter
        /// text and it needs no assignment.
        /// </summary>
        public evCCeCTeDescEvento descEvento { get; set; }
        /// <summary>
        /// Each correction becomes a repeated infCorrecao sibling with no wrapper element; a null
        /// array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infCorrecao")]
        public evCCeCTeInfCorrecao[] infCorrecao { get; set; }
        /// <summary>
        /// xCondUso likewise holds its only member by default, so the fixed conditions text is
        /// written without being set.
        /// </summary>
        public evCCeCTeXCondUso xCondUso { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class evCCeCTeInfCorrecao
    {
        /// <summary>
        /// All four fields are strings written exactly as assigned, and nroItemAlterado is left out
        /// when null.
        /// </summary>
        public string grupoAlterado { get; set; }
        public string campoAlterado { get; set; }
        public string valorAlterado { get; set; }
        public string nroItemAlterado { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum evCCeCTeDescEvento
    {
        [System.Xml.Serialization.XmlEnumAttribute("Carta de Correcao")]
        CartadeCorrecao,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum evCCeCTeXCondUso
    {
        /// <summary>
        /// This XmlEnum text is the exact string serialized as xCondUso, character for character.
        /// Any edit to the literal changes the output, and reading XML with different text fails to
        /// map to this member.
        /// </summary>
        [System.Xml.Serialization.XmlEnumAttribute("A Carta de Correção é disciplinada pelo Art. 58-B do CONVÊNIO/SINIEF 06/89: Fica permitida a utilização de carta de correção, para regularização de erro ocorrido na emissão de documentos fiscais relativos à prestação de serviço de transporte, desde que o erro não esteja relacionado com: I - as variáveis que determinam o valor do imposto tais como: base de cálculo, alíquota, diferença de preço, quantidade, valor da prestação;II - a correção de dados cadastrais que implique mudança do emitente, tomador, remetente ou do destinatário;III - a data de emissão ou de saída.")]
        ACartadeCorrecaoedisciplinadapeloArt58BdoCONVENIOSINIEF0689FicapermitidaautilizacaodecartadecorrecaopararegularizacaodeerroocorridonaemissaodedocumentosfiscaisrelativosaprestacaodeservicodetransportedesdequeoerronaoestejarelacionadocomIasvariaveisquedeterminamovalordoimpostotaiscomobasedecalculoaliquotadiferencadeprecoquantidadevalordaprestacaoIIacorrecaodedadoscadastraisqueimpliquemudancadoemitentetomadorremetenteoudodestinatarioIIIadatadeemissaooudesaida,
    }
}
