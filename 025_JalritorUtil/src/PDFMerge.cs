using System.Collections.Generic;
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;

namespace Jalritor.Util
{
    /// <summary>
    /// Joins PDF documents, in the order they are added, into one.
    /// </summary>
    public class PDFMerge
    {
        private readonly List<byte[]> _documentos = new List<byte[]>();

        public void Add(byte[] documento)
        {
            _documentos.Add(documento);
        }

        /// <summary>
        /// Every page of every document added, in one PDF.
        /// </summary>
        public MemoryStream Marge
        {
            get
            {
                var saida = new MemoryStream();
                var documento = new Document();
                var copia = new PdfCopy(documento, saida);
                documento.Open();
                foreach (byte[] pdf in _documentos)
                {
                    var leitor = new PdfReader(pdf);
                    for (int pagina = 1; pagina <= leitor.NumberOfPages; pagina++)
                        copia.AddPage(copia.GetImportedPage(leitor, pagina));
                    leitor.Close();
                }
                documento.Close();
                return saida;
            }
        }
    }
}
