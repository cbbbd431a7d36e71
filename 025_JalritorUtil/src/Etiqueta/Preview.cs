/*
 * Turns the labels into one HTML string for on-screen preview. GerarPreview walks the labels in
 * order and opens a new flex row every porLinha labels. Each label becomes a dashed box sized by
 * the layout, and Linha places each of its lines in it, choosing the markup by TipoDados. Text and
 * barcode values are taken from ImpressaoPPLA, so the preview shows the same strings the printer
 * receives. Texto and Codigo HTML-encode what they show, and Mm writes every millimetre value for
 * CSS.
 */
using Jalritor.Util.Etiqueta.Entidades;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Text;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Builds an HTML preview of the labels for the screen: the labels stand in rows of
    /// QuantidadeEtiquetasLinha, each one a box of the layout's size in millimetres, with every line
    /// at its position. Text and numbers show as they would print; barcodes and QR codes show
    /// their value in a framed box of their height; images show as they are.
    /// </summary>
    class Preview
    {
        private readonly EtiquetaLayout etiquetaLayout;
        private readonly List<Entidades.Etiqueta> etiquetas;

        internal Preview(EtiquetaLayout etiquetaLayout, List<Entidades.Etiqueta> etiquetas)
        {
            this.etiquetaLayout = etiquetaLayout;
            this.etiquetas = etiquetas;
        }

        internal string GerarPreview()
        {
            var html = new StringBuilder();
            // The floor of 1 keeps i % porLinha from dividing by zero when the layout holds 0 or a
            // negative count.
            int porLinha = Math.Max(1, etiquetaLayout.QuantidadeEtiquetasLinha);

            html.Append("<div class=\"etiquetas-preview\">");
            for (int i = 0; i < etiquetas.Count; i++)
            {
                // With porLinha 3, rows open at i = 0, 3 and 6. The first opens without a closing
                // tag, and each later one closes the row before it.
                if (i % porLinha == 0)
                    html.Append(i == 0 ? "<div class=\"etiquetas-linha\" style=\"display:flex\">" : "</div><div class=\"etiquetas-linha\" style=\"display:flex\">");

                html.AppendFormat("<div class=\"etiqueta\" style=\"position:relative;overflow:hidden;border:1px dashed #999;width:{0}mm;height:{1}mm\">",
                    Mm(etiquetaLayout.Largura), Mm(etiquetaLayout.Altura));
                foreach (EtiquetaLinha etiquetaLinha in etiquetas[i].EtiquetaLinhas)
                    html.Append(Linha(etiquetaLinha));
                html.Append("</div>");
            }
            // The last row is closed only if one was opened, so an empty list gives just the outer
            // div.
            if (etiquetas.Count > 0) html.Append("</div>");
            html.Append("</div>");

            return html.ToString();
        }

        private string Linha(EtiquetaLinha etiquetaLinha)
        {
            // Rotation is read as 90-degree steps from an enum value of 1, so 1 gives 0deg and 2
            // gives 90deg. Rotating from the top left keeps the line anchored at its position.
            string posicao = string.Format("position:absolute;left:{0}mm;top:{1}mm;transform:rotate({2}deg);transform-origin:top left;",
                Mm(etiquetaLinha.PosicaoHorizontal), Mm(etiquetaLinha.PosicaoVertical), ((int)etiquetaLinha.Rotacao - 1) * 90);

            switch (etiquetaLinha.TipoDados)
            {
                case TipoDados.Texto:
                    return Texto(posicao, etiquetaLinha.Fonte, ImpressaoPPLA.TextoImprimir(etiquetaLinha));
                case TipoDados.Numerico:
                    // When decimals are set, the minimum and maximum places are both that count.
                    // Otherwise the raw text is shown unformatted.
                    string numero = etiquetaLinha.NumeroCasasDecimais > 0
                        ? FormatHelper.Valor(etiquetaLinha.Texto, etiquetaLinha.NumeroCasasDecimais, etiquetaLinha.NumeroCasasDecimais)
                        : etiquetaLinha.Texto;
                    // Prefix, number and suffix are joined by single spaces, so an empty prefix
                    // leaves a leading space.
                    return Texto(posicao, etiquetaLinha.Fonte, string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo, numero, etiquetaLinha.TextoSufixo));
                case TipoDados.CodigoBarra:
                    // A barcode with no value adds nothing to the label.
                    if (string.IsNullOrEmpty(etiquetaLinha.Texto)) return string.Empty;
                    return Codigo(posicao, "barcode", etiquetaLinha.CodigoBarrasAltura, ImpressaoPPLA.CodigoBarrasCompleto(etiquetaLinha));
                case TipoDados.QrCode:
                    if (string.IsNullOrEmpty(etiquetaLinha.Texto)) return string.Empty;
                    // The width is set equal to the height, so the QR box is a square of
                    // CodigoBarrasAltura millimetres.
                    return Codigo(posicao + string.Format("width:{0}mm;", etiquetaLinha.CodigoBarrasAltura), "qrcode", etiquetaLinha.CodigoBarrasAltura, etiquetaLinha.Texto.Trim());
                case TipoDados.Imagem:
                    if (etiquetaLinha.Imagem == null || etiquetaLinha.Imagem.Length == 0) return string.Empty;
                    // Image width and height are in pixels from DimensoesImagem, while its
                    // position is in millimetres.
                    return string.Format("<img class=\"imagem\" style=\"{0}width:{1}px;height:{2}px\" src=\"data:image;base64,{3}\"/>", posicao,
                        etiquetaLinha.DimensoesImagem.Width, etiquetaLinha.DimensoesImagem.Height, Convert.ToBase64String(etiquetaLinha.Imagem));
                default:
                    return string.Empty;
            }
        }

        private string Texto(string posicao, int fonte, string texto)
        {
            // A font of 0 or less falls back to 8pt.
            return string.Format("<span class=\"texto\" style=\"{0}white-space:nowrap;font-size:{1}pt\">{2}</span>", posicao, fonte > 0 ? fonte : 8,
                WebUtility.HtmlEncode(texto));
        }

        private string Codigo(string posicao, string classe, int altura, string valor)
        {
            return string.Format("<span class=\"{0}\" style=\"{1}display:block;border:1px solid #000;height:{2}mm;font-family:monospace;font-size:7pt\">{3}</span>",
                classe, posicao, altura, WebUtility.HtmlEncode(valor));
        }

        private string Mm(decimal valor)
        {
            // "0.##" keeps at most two decimals with a dot in any culture, so 12.50 gives "12.5"
            // and 3.456 gives "3.46".
            return valor.ToString("0.##", CultureInfo.InvariantCulture);
        }
    }
}
