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

        public PDFMerge()
        {
        }

        public PDFMerge(List<byte[]> documentos)
        {
            _documentos.AddRange(documentos);
        }

        public void Add(byte[] documento)
        {
            _documentos.Add(documento);
        }

        /// <summary>
        /// Every page of every document added, in one PDF.
        /// </summary>
        public MemoryStream Marge()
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

        /// <summary>
        /// Every page of every document added, reduced so that paginasPorFolha of them share each
        /// A4 sheet, in rows from top left; two per sheet stand side by side on a landscape sheet.
        /// </summary>
        public MemoryStream MargePaginasPorFolha(int paginasPorFolha = 2)
        {
            int colunas = (int)System.Math.Ceiling(System.Math.Sqrt(paginasPorFolha));
            int linhas = (paginasPorFolha + colunas - 1) / colunas;
            Rectangle folha = colunas > linhas ? new Rectangle(PageSize.A4.Height, PageSize.A4.Width) : PageSize.A4;
            float largura = folha.Width / colunas, altura = folha.Height / linhas;

            var saida = new MemoryStream();
            var documento = new Document(folha, 0, 0, 0, 0);
            var escritor = PdfWriter.GetInstance(documento, saida);
            documento.Open();
            int posicao = 0;
            foreach (byte[] pdf in _documentos)
            {
                var leitor = new PdfReader(pdf);
                for (int pagina = 1; pagina <= leitor.NumberOfPages; pagina++)
                {
                    if (posicao == paginasPorFolha)
                    {
                        documento.NewPage();
                        posicao = 0;
                    }
                    var importada = escritor.GetImportedPage(leitor, pagina);
                    float escala = System.Math.Min(largura / importada.Width, altura / importada.Height);
                    float x = (posicao % colunas) * largura;
                    float y = folha.Height - (posicao / colunas + 1) * altura;
                    escritor.DirectContent.AddTemplate(importada, escala, 0, 0, escala, x, y);
                    posicao++;
                }
            }
            documento.Close();
            return saida;
        }
    }
}
