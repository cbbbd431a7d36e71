using System.Collections.Generic;
using System.Drawing;

namespace Jalritor.Util.Etiqueta.Entidades
{
    /// <summary>
    /// One label to print: the lines (fields) laid out on it.
    /// </summary>
    public class Etiqueta
    {
        public List<EtiquetaLinha> EtiquetaLinhas { get; set; } = new List<EtiquetaLinha>();
    }

    /// <summary>
    /// The label stock and printer: sizes, margins and spacings in millimetres, labels per row and
    /// per page, and the printer's heat and speed.
    /// </summary>
    public class EtiquetaLayout
    {
        public ModeloImpressora ModeloImpressora { get; set; }
        public decimal Largura { get; set; }
        public decimal Altura { get; set; }
        public int QuantidadeEtiquetasLinha { get; set; } = 1;
        public int QuantidadeEtiquetasPorPagina { get; set; } = 1;
        public int? Temperatura { get; set; }
        public int? Velocidade { get; set; }
        public decimal FolhaLargura { get; set; }
        public decimal FolhaAltura { get; set; }
        public decimal MargemEsquerda { get; set; }
        public decimal MargemBase { get; set; }
        public decimal EspacamentoHorizontal { get; set; }
        public decimal EspacamentoVertical { get; set; }
    }

    /// <summary>
    /// One field of a label: what it holds, where it stands (millimetres from the label's corner),
    /// its font size in points or barcode height in millimetres, and how its text is cut and framed.
    /// </summary>
    public class EtiquetaLinha
    {
        public TipoDados TipoDados { get; set; }
        public decimal PosicaoVertical { get; set; }
        public decimal PosicaoHorizontal { get; set; }
        public Rotacao Rotacao { get; set; } = Rotacao.Rotacao_Normal;
        public int Fonte { get; set; }
        public string Texto { get; set; }
        public string TextoPrefixo { get; set; }
        public string TextoSufixo { get; set; }
        /// <summary>1-based first character of Texto to print.</summary>
        public int TextoPosicaoInicial { get; set; } = 1;
        /// <summary>1-based last character of Texto to print; 0 prints to the end.</summary>
        public int TextoPosicaoFinal { get; set; }
        public int NumeroCasasDecimais { get; set; }
        public CodigoBarrasTipo CodigoBarrasTipo { get; set; } = CodigoBarrasTipo.Code_128;
        public int CodigoBarrasAltura { get; set; }
        public byte[] Imagem { get; set; }
        public Size DimensoesImagem { get; set; }
    }
}
