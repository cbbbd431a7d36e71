/*
 * Models the SPC query request as a SOAP envelope for XmlSerializer. Envelope and Body are in the
 * SOAP namespace, the filtro element is in the SPC web-service namespace, and its children are
 * unqualified with hyphenated names. The person type is written as the letter F or J, and the
 * optional input code is written only when it is positive.
 */
using System;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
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
                [XmlElement("codigo-produto", Namespace = "")]
                public int CodigoProduto { get; set; }

                [XmlElement("tipo-consumidor", Namespace = "")]
                public TipoConsumidor TipoPessoa { get; set; }

                [XmlElement("documento-consumidor", Namespace = "")]
                public String DocumentoConsumidor { get; set; }

                [XmlElement("codigo-insumo-opcional", Namespace = "")]
                public int CodigoInsumo { get; set; }

                /// <summary>
                /// XmlSerializer finds this method by its naming pattern, so when CodigoInsumo is 0
                /// or negative the codigo-insumo-opcional element is left out entirely.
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
