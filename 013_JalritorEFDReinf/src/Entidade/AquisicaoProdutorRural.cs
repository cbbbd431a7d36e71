/*
 * Describes one acquisition from a rural producer: the producer's inscription, the acquisition
 * indicative, the gross value, and the contribution, Senar and RAT amounts, plus the receipt
 * number and the returned results.
 */
using System;using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util;

namespace Jalritor.EFDReinf.Entidade
{
    public class AquisicaoProdutorRural : IEntidade
    {
        public string ID { get; set; }
        /// <summary>
        /// This is a public field rather than a property, like retEventos in the sibling entities.
        /// </summary>
        public Retornos retEventos;
        public int CodEmpresas { get; set; }
        public TipoInscricaoProdutor tipoInscricaoProdutor { get; set; }
        public string nrInscricaoProdutor { get; set; }
        public string indicadorContribuicaoFolhaPagamento { get; set; }
        public IndicativoAquisicaoProdutorRural indicativoAquisicao { get; set; }
        public decimal valorBruto { get; set; }
        public decimal valorContribuicaoPrevidenciaria { get; set; }
        public decimal valorSenar { get; set; }
        public decimal valorRAT { get; set; }
        public string Evento_numeroRecibo { get; set; }
    }
}
