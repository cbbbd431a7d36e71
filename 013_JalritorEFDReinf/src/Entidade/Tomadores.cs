/*
 * Totals for one service taker identified by inscription type and number, with a work indicator,
 * gross value, retention base, retained and non-retained main and additional amounts, a receipt
 * number, and the supporting documents.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class Tomadores : IEntidade
    {
        public string ID { get; set; }
        public Retornos retEventos;
        public int tipoInscricaoTomador { get; set; }
        public string nrInscricaoTomador { get; set; }
        public int indicadorObra { get; set; }
        public decimal vlrTotalBruto { get; set; }
        /// <summary>
        /// These totals are stored as given and are not derived from ListaDocumentos.
        /// </summary>
        public decimal vlrTotalBaseRetencao { get; set; }
        public decimal vlrTotalRetencaoPrincipal { get; set; }
        public decimal vlrTotalRetencaoAdicional { get; set; }
        public decimal vlrTotalNaoRetencaoPrincipal { get; set; }
        public decimal vlrTotalNaoRetencaoAdicional { get; set; }
        public string Evento_numeroRecibo { get; set; }
        public List<Documentos> ListaDocumentos { get; set; }

        public Tomadores()
        {
            // Starts empty so documents can be appended directly.
            ListaDocumentos = new List<Documentos>();
        }
    }
}
