/*
 * SOAP envelope for an SPC consultation request. The filtro element sits in the SPC web-service
 * namespace, and its children are written unqualified, with hyphenated names.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class ConsultarSPC
    {
        [XmlElement(Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public ConsultarSPCBody Body { get; set; }

        public class ConsultarSPCBody
        {
            [XmlElement("filtro", Namespace = "http://webservice.consulta.spcjava.spcbrasil.org/")]
            public Filtros filtros { get; set; }

            public class Filtros
            {
                /// <summary>
                /// CodigoProduto is always written, even when it is 0.
                /// </summary>
                [XmlElement("codigo-produto", Namespace = "")]
                public int CodigoProduto { get; set; }

                [XmlElement("tipo-consumidor", Namespace = "")]
                public TipoConsumidor TipoPessoa { get; set; }

                [XmlElement("documento-consumidor", Namespace = "")]
                public string DocumentoConsumidor { get; set; }

                [XmlElement("codigo-insumo-opcional", Namespace = "")]
                public int CodigoInsumo { get; set; }

                /// <summary>
                /// XmlSerializer calls ShouldSerialize{Property} by convention. The optional
                /// element is written only when CodigoInsumo is above 0, so 0 or a negative value
                /// leaves it out.
                /// </summary>
                public bool ShouldSerializeCodigoInsumo()
                {
                    return CodigoInsumo > 0;
                }
            }
        }

        public enum TipoConsumidor
        {
            [XmlEnum("F")]
            F,
            [XmlEnum("J")]
            J
        }
    }
}
