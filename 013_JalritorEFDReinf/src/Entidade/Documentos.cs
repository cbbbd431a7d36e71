/*
 * One fiscal document with series, number, issue date, gross value and notes, which owns a list of
 * service lines.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class Documentos : IEntidade
    {
        public string serie { get; set; }
        public string numeroDocumento { get; set; }
        public DateTime dataEmissaoNF { get; set; }
        public decimal vlrBruto { get; set; }
        public string obs { get; set; }
        /// <summary>
        /// When written with XmlSerializer, each list item becomes a DocumentosServicos element.
        /// </summary>
        [XmlArrayItem("DocumentosServicos", typeof(DocumentosServicos))]
        public List<DocumentosServicos> ListaDocumentosServicos { get; set; }

        public Documentos()
        {
            // Starts empty so service lines can be added directly.
            ListaDocumentosServicos = new List<DocumentosServicos>();
        }
    }
}
