/*
 * Totals for one service provider identified by CNPJ: gross value, retention base, main and
 * additional retained and non-retained amounts, a CPRB indicator, the receipt number, and the
 * documents behind those totals.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class Prestadores : IEntidade
    {
        public string ID { get; set; }
        public Retornos retEventos;
        public string cnpjPrestador { get; set; }
        /// <summary>
        /// The caller sets these totals; nothing here sums them from ListaDocumentos.
        /// </summary>
        public decimal vlrTotalBruto { get; set; }
        public decimal vlrTotalBaseRetencao { get; set; }
        public decimal vlrTotalRetencaoPrincipal { get; set; }
        public decimal vlrTotalRetencaoAdicional { get; set; }
        public decimal vlrTotalNaoRetencaoPrincipal { get; set; }
        public decimal vlrTotalNaoRetencaoAdicional { get; set; }
        public int indicadorCPRB { get; set; }
        public string Evento_numeroRecibo { get; set; }
        public List<Documentos> ListaDocumentos { get; set; }

        public Prestadores()
        {
            // Created empty so documents can be appended directly.
            ListaDocumentos = new List<Documentos>();
        }
    }
}
