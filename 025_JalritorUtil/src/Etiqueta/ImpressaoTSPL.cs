using System;
using System.Globalization;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Builds command strings in the TSPL language (Zetex TSPL printers). The label size is given
    /// in millimetres; positions arrive in millimetres and are written in dots of a 203 dpi head
    /// (8 dots a millimetre).
    /// </summary>
    class ImpressaoTSPL
    {
        private const int PontosPorMilimetro = 8;

        internal string IniciaEtiqueta(decimal larguraEtiqueta, decimal alturaEtiqueta)
        {
            string retorno = string.Empty;
            retorno += string.Format(CultureInfo.InvariantCulture, "SIZE {0} mm,{1} mm{2}", larguraEtiqueta, alturaEtiqueta, Environment.NewLine);
            retorno += string.Format("GAP 2 mm,0 mm{0}", Environment.NewLine);
            retorno += string.Format("DIRECTION 1{0}", Environment.NewLine);
            retorno += string.Format("CLS{0}", Environment.NewLine);
            return retorno;
        }

        internal string FinalizaEtiqueta()
        {
            return string.Format("PRINT 1,1{0}", Environment.NewLine);
        }

        internal string Rotacao(Rotacao rotacao)
        {
            switch (rotacao)
            {
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_90:
                    return "90";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_180:
                    return "180";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_270:
                    return "270";
                default:
                    return "0";
            }
        }

        internal string CodigoBarraTipo(CodigoBarrasTipo codigoBarraTipo)
        {
            switch (codigoBarraTipo)
            {
                case CodigoBarrasTipo.EAN_13:
                    return "EAN13";
                case CodigoBarrasTipo.EAN_14:
                    return "EAN14";
                case CodigoBarrasTipo.I25:
                    return "25";
                default:
                    return "128";
            }
        }

        /// <summary>
        /// Picks the resident font nearest to the size in points: 1 (smallest) to 5 (largest).
        /// </summary>
        internal string Fonte(int tamanho)
        {
            if (tamanho <= 4) return "1";
            if (tamanho <= 7) return "2";
            if (tamanho <= 9) return "3";
            if (tamanho <= 12) return "4";
            return "5";
        }

        internal string ImprimeTexto(Rotacao rotacao, int fonte, decimal linha, decimal coluna, string texto)
        {
            return string.Format("TEXT {0},{1},\"{2}\",{3},1,1,\"{4}\"{5}", Pontos(coluna), Pontos(linha), Fonte(fonte), Rotacao(rotacao),
                Escapa(texto), Environment.NewLine);
        }

        internal string ImprimeCodigobarra(Rotacao rotacao, CodigoBarrasTipo codigoBarraTipo, int altura, decimal linha, decimal coluna, string texto)
        {
            return string.Format("BARCODE {0},{1},\"{2}\",{3},1,{4},2,4,\"{5}\"{6}", Pontos(coluna), Pontos(linha), CodigoBarraTipo(codigoBarraTipo),
                Pontos(altura), Rotacao(rotacao), Escapa(texto), Environment.NewLine);
        }

        /// <summary>
        /// A QR code of about the given side in millimetres: the cell width is the side in dots over
        /// the 29 modules of a small symbol, at least 1.
        /// </summary>
        internal string ImprimeQRCode(Rotacao rotacao, int altura, decimal linha, decimal coluna, string texto)
        {
            int celula = Math.Max(1, Math.Min(10, Pontos(altura) / 29));
            return string.Format("QRCODE {0},{1},M,{2},A,{3},\"{4}\"{5}", Pontos(coluna), Pontos(linha), celula, Rotacao(rotacao),
                Escapa(texto), Environment.NewLine);
        }

        private int Pontos(decimal milimetros)
        {
            return ConversorHelper.Int(milimetros * PontosPorMilimetro);
        }

        /// <summary>
        /// A quote inside a quoted field is sent as \["] in TSPL.
        /// </summary>
        private string Escapa(string texto)
        {
            return (texto ?? string.Empty).Replace("\"", "\\[\"]");
        }
    }
}
