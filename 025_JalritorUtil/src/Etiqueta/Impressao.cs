/*
 * Turns a list of labels into printer command text or a PDF document, following one shared layout.
 * GerarImpressao first checks the preview flag, and otherwise picks a generator from the layout's
 * printer model. Each printer generator walks the labels in order and places them in columns
 * across a row. It offsets every line's coordinates by the label's column, and for PPLA and EPL
 * also by its row, then appends the per-language helper's commands between start and end calls.
 * The PDF path draws the same lines with iTextSharp on pages sized from the layout and returns the
 * file as a stream. Where a generator formats a numeric line itself, it writes the result back
 * into that line's Texto, and the EPL path can overwrite the layout's temperature and speed.
 */
using iTextSharp.text;
using iTextSharp.text.pdf;
using Jalritor.Util.Etiqueta.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Holds one layout and a preview flag for its whole lifetime. Each call to GerarImpressao
    /// builds new output from the labels passed in, but the generators read and sometimes assign to
    /// the layout and to the caller's label lines rather than to private copies.
    /// </summary>
    public class Impressao
    {
        /// <summary>
        /// Layout that drives every generator: label width and height, labels per row, printer
        /// model, and for PDF the sheet size, margins and gaps. Gerar_EPL assigns to its
        /// Temperatura and Velocidade, so out-of-range values are replaced on this object and stay
        /// replaced for later calls.
        /// </summary>
        private EtiquetaLayout EtiquetaLayout;
        /// <summary>
        /// When true, GerarImpressao returns the preview result and never looks at the printer
        /// model, so no command text or PDF is produced.
        /// </summary>
        private bool mostrarPreview;

        /// <summary>
        /// Both arguments are stored as given and nothing is validated here. The layout is only
        /// read when GerarImpressao runs, so bad values surface at that point.
        /// </summary>
        public Impressao(EtiquetaLayout EtiquetaLayout, bool Preview)
        {
            this.EtiquetaLayout = EtiquetaLayout;
            mostrarPreview = Preview;
        }

        /// <summary>
        /// The runtime type of the result depends on the route taken. Printer languages give a
        /// command string, PDF gives a MemoryStream, and previewing gives whatever
        /// Preview.GerarPreview returns. A printer model with no case below gives an empty string.
        /// </summary>
        public object GerarImpressao(List<Entidades.Etiqueta> Etiquetas)
        {
            // Preview wins over the printer model, so even a PDF layout yields a preview when the
            // flag is set.
            if (mostrarPreview)
            {
                return new Preview(EtiquetaLayout, Etiquetas).GerarPreview();
            }
            // Bematech, Elgin and Zebra all share the EPL generator. Argox, the two Zetex
            // variants, PDF and Datamax each have their own.
            switch (EtiquetaLayout.ModeloImpressora)
            {
                case ModeloImpressora.Argox:
                    return Gerar_PPLA(Etiquetas);
                case ModeloImpressora.Bematech:
                case ModeloImpressora.Elgin:
                case ModeloImpressora.Zebra:
                    return Gerar_EPL(Etiquetas);
                case ModeloImpressora.ZetexTSPL:
                    return Gerar_TSPL(Etiquetas);
                case ModeloImpressora.ZetexWPL:
                    return Gerar_WPL(Etiquetas);
                case ModeloImpressora.PDF:
                    return Gerar_PDF(Etiquetas);
                case ModeloImpressora.Datamax:
                    return Gerar_DPL(Etiquetas);
            }
            // Reached only for a model with no case in the switch. The caller gets an empty
            // command string instead of an exception, so it must check for that itself.
            return string.Empty;
        }

        /// <summary>
        /// Builds PPLA output for Argox. Each line's command comes from
        /// ImpressaoPPLA.ImprimeConteudoLinha once its absolute position is known. With Altura
        /// above zero, rows of labels are stacked down one form, one label height per row. With
        /// Altura zero every row gets its own form.
        /// </summary>
        private string Gerar_PPLA(List<Entidades.Etiqueta> Etiquetas)
        {
            ImpressaoPPLA ImpressaoPPLA = new ImpressaoPPLA();
            int colunaEtiqueta = 1;
            int linhaEtiqueta = 1;
            int k, l, m;
            int qtdeEtiquetas = Etiquetas.Count;
            // The accumulator named ZPL holds PPLA text. A form is opened before the first label
            // so that its lines have a form to land in.
            string ZPL = ImpressaoPPLA.IniciaEtiqueta();
            // m indexes the labels, while colunaEtiqueta and linhaEtiqueta track the grid cell.
            // Both counters are 1-based, so the first column and the first row add no offset.
            for (m = 0; m < qtdeEtiquetas; m++)
            {
                foreach (EtiquetaLinha etiquetaLinha in Etiquetas[m].EtiquetaLinhas)
                {
                    // If the line's vertical position in the current stack would pass 999, the
                    // form is closed and a new one opened with the row counter back at 1. For
                    // example, with Altura 300, a line at 50 on row 4 gives 50 + 900 = 950 and
                    // stays. On row 5 it gives 50 + 1200 = 1250, which starts a new form, and the
                    // line then lands at 50.
                    if (ConversorHelper.Int((etiquetaLinha.PosicaoVertical) + ((linhaEtiqueta - 1) * EtiquetaLayout.Altura)) > 999)
                    {
                        ZPL += ImpressaoPPLA.FinalizaEtiqueta();
                        ZPL += ImpressaoPPLA.IniciaEtiqueta();
                        linhaEtiqueta = 1;
                    }
                    // k is the vertical position: the line's own offset plus one label height per
                    // earlier row. l is the horizontal position: the line's offset plus one label
                    // width per earlier column. For example, Largura 400 and a line at 20 in
                    // column 3 give l = 20 + 2 * 400 = 820. Both values go through
                    // ConversorHelper.Int before being sent.
                    k = ConversorHelper.Int((etiquetaLinha.PosicaoVertical) + ((linhaEtiqueta - 1) * EtiquetaLayout.Altura));
                    l = ConversorHelper.Int((etiquetaLinha.PosicaoHorizontal) + ((colunaEtiqueta - 1) * EtiquetaLayout.Largura));
                    ZPL += ImpressaoPPLA.ImprimeConteudoLinha(etiquetaLinha.TipoDados, etiquetaLinha, k, l);
                }
                // After each label the column moves right by one. A row ends when the column
                // passes QuantidadeEtiquetasLinha or when this is the last label, so a short final
                // row is still closed. With 3 per row and 7 labels, rows end after labels 3, 6 and
                // 7.
                colunaEtiqueta++;
                if (colunaEtiqueta > EtiquetaLayout.QuantidadeEtiquetasLinha || m == qtdeEtiquetas - 1)
                {
                    linhaEtiqueta++;
                    colunaEtiqueta = 1;
                    // With no label height there is no stacking, so each row is its own form. The
                    // form is closed here and reopened only when more labels follow, which keeps
                    // an empty form from being opened at the end.
                    if (EtiquetaLayout.Altura == 0)
                    {
                        ZPL += ImpressaoPPLA.FinalizaEtiqueta();
                        if (m != qtdeEtiquetas - 1)
                        {
                            ZPL += ImpressaoPPLA.IniciaEtiqueta();
                        }
                    }
                }
            }
            // With Altura above zero, the rows were stacked into one form, or into a series of
            // forms started by the 999 check. Only the last of these is still open and is closed
            // here. With Altura zero, every row was already closed inside the loop.
            if (EtiquetaLayout.Altura > 0)
                ZPL += ImpressaoPPLA.FinalizaEtiqueta();
            else if (qtdeEtiquetas % EtiquetaLayout.QuantidadeEtiquetasLinha != 0 && EtiquetaLayout.Altura > 0)
                ZPL += ImpressaoPPLA.FinalizaEtiqueta();
            // The result is plain PPLA text for the caller to send to the printer; no file
            // terminator is added for this language.
            return ZPL;
        }

        /// <summary>
        /// Builds EPL commands for Bematech, Elgin and Zebra. Positions use the same grid as
        /// Gerar_PPLA. Here the text, barcode, numeric and QR cases are formatted before each
        /// ImpressaoEPL call, and a file terminator is appended at the end.
        /// </summary>
        private string Gerar_EPL(List<Entidades.Etiqueta> Etiquetas)
        {
            ImpressaoEPL ImpressaoEPL = new ImpressaoEPL();
            int ColunaEtiqueta = 1;
            int LinhaEtiqueta = 1;
            decimal l, c;
            int m;
            int QtdeEtiquetas = Etiquetas.Count;
            string Codigo;
            int TextoPosI = 0;
            int TextoPosF = 0;
            string Texto = "";
            string TextoImprimir = "";
            string Comandos;
            // A Temperatura outside 1 to 10 is replaced by 7 on the layout itself. A null value
            // fails both comparisons and stays null, and the ?? 7 below covers it. Velocidade
            // follows the same rule with the range 1 to 6 and a default of 3.
            if (EtiquetaLayout.Temperatura < 1 || EtiquetaLayout.Temperatura > 10)
            {
                EtiquetaLayout.Temperatura = 7;
            }
            if (EtiquetaLayout.Velocidade < 1 || EtiquetaLayout.Velocidade > 6)
            {
                EtiquetaLayout.Velocidade = 3;
            }
            // The start command carries heat and speed, and every later IniciaEtiqueta repeats the
            // same two values.
            Comandos = ImpressaoEPL.IniciaEtiqueta((EtiquetaLayout.Temperatura ?? 7), (EtiquetaLayout.Velocidade ?? 3));
            for (m = 0; m < QtdeEtiquetas; m++)
            {
                foreach (EtiquetaLinha etiquetaLinha in Etiquetas[m].EtiquetaLinhas)
                {
                    // l is the vertical position and c the horizontal one. They stay decimals here
                    // rather than being converted to int as in PPLA. For example, Altura 250 on
                    // the second row with a line at 30 gives l = 30 + 250 = 280.
                    l = etiquetaLinha.PosicaoVertical + ((LinhaEtiqueta - 1) * EtiquetaLayout.Altura);
                    c = etiquetaLinha.PosicaoHorizontal + ((ColunaEtiqueta - 1) * EtiquetaLayout.Largura);
                    switch (etiquetaLinha.TipoDados)
                    {
                        // A text line is trimmed and stripped of accents, then cut to the 1-based,
                        // inclusive range from TextoPosicaoInicial to TextoPosicaoFinal. For
                        // example, "ABCDEFGH" with 3 and 5 gives TextoPosI = 2 and Substring(2) =
                        // "CDEFGH". TextoPosF is then 5 - 2 = 3, and the result is "CDE".
                        case TipoDados.Texto:
                            Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            // TextoPosicaoInicial has to be at least 1. A value of 0 or less makes
                            // TextoPosI negative, and Substring then throws
                            // ArgumentOutOfRangeException. A start past the end of the text gives
                            // empty text. A start exactly one past the end gives an empty
                            // Substring.
                            TextoPosI = etiquetaLinha.TextoPosicaoInicial - 1;
                            if (Texto.Length >= TextoPosI)
                            {
                                Texto = Texto.Substring(TextoPosI);
                                // A TextoPosicaoFinal of 0 or less means there is no upper bound.
                                // An end beyond the remaining text leaves the text as it is.
                                if (etiquetaLinha.TextoPosicaoFinal > 0)
                                {
                                    TextoPosF = etiquetaLinha.TextoPosicaoFinal - TextoPosI;
                                    if (Texto.Length > TextoPosF)
                                        Texto = Texto.Substring(0, TextoPosF);
                                }
                            }
                            else
                            {
                                Texto = "";
                            }
                            // Prefix, text and suffix are joined with single spaces and trimmed,
                            // so a missing prefix or suffix leaves no outer space. An empty middle
                            // still leaves two spaces between prefix and suffix. For example,
                            // prefix "R$", text "10" and no suffix give "R$ 10".
                            TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            // When prefix, text and suffix are all empty, no command is written
                            // for the line.
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoEPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                            etiquetaLinha.Fonte,
                                                            l,
                                                            c,
                                                            TextoImprimir);
                            }
                            break;
                        case TipoDados.CodigoBarra:
                            // Each value is left-padded with zeros to the minimum length for its
                            // symbology. For example, EAN_13 turns "12345" into "0000000012345".
                            // PadLeft never shortens a longer value. A barcode line with empty
                            // text is skipped, as in the other generators.
                            // Unknown types print "000000".
                            if (string.IsNullOrEmpty(etiquetaLinha.Texto))
                                break;
                            switch (etiquetaLinha.CodigoBarrasTipo)
                            {
                                case CodigoBarrasTipo.Code_128:
                                    Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                    break;
                                case CodigoBarrasTipo.EAN_13:
                                    Codigo = etiquetaLinha.Texto.PadLeft(13, '0');
                                    break;
                                case CodigoBarrasTipo.EAN_14:
                                    Codigo = etiquetaLinha.Texto.PadLeft(14, '0');
                                    break;
                                case CodigoBarrasTipo.I25:
                                    Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                    break;
                                default:
                                    Codigo = "000000";
                                    break;
                            }
                            // Rotation and barcode height come straight from the line, and the
                            // value sent is the padded Codigo rather than the raw text.
                            Comandos += ImpressaoEPL.ImprimeCodigobarra(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.CodigoBarrasTipo,
                                                        etiquetaLinha.CodigoBarrasAltura,
                                                        l,
                                                        c,
                                                        Codigo);
                            break;
                        // When decimal places are set, the formatted value replaces
                        // etiquetaLinha.Texto. The caller's line object therefore holds the
                        // formatted text after this call.
                        case TipoDados.Numerico:
                            if (etiquetaLinha.NumeroCasasDecimais > 0)
                            {
                                etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto,
                                                                         etiquetaLinha.NumeroCasasDecimais,
                                                                         etiquetaLinha.NumeroCasasDecimais);
                            }
                            // Unlike the text case, numeric output is not trimmed, stripped of
                            // accents or checked for emptiness. An empty prefix therefore leaves a
                            // leading space, and an empty line still writes a command.
                            Comandos += ImpressaoEPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.Fonte,
                                                        l,
                                                        c,
                                                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                                                        etiquetaLinha.Texto,
                                                        etiquetaLinha.TextoSufixo));
                            break;
                        // QR content gets the same accent removal and prefix and suffix joining as
                        // text, but no substring range. ImprimeQRCode here takes
                        // CodigoBarrasAltura and the position but no rotation.
                        case TipoDados.QrCode:
                            Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoEPL.ImprimeQRCode(etiquetaLinha.CodigoBarrasAltura,
                                                                       l,
                                                                       c,
                                                                       TextoImprimir);
                            }
                            break;
                        default:
                            break;
                    }
                }
                // Row bookkeeping works as in Gerar_PPLA. With Altura zero, each row is its own
                // label, closed here and reopened with the same heat and speed when labels remain.
                ColunaEtiqueta++;
                if (ColunaEtiqueta > EtiquetaLayout.QuantidadeEtiquetasLinha || m == (QtdeEtiquetas - 1))
                {
                    LinhaEtiqueta++;
                    ColunaEtiqueta = 1;
                    if (EtiquetaLayout.Altura == 0)
                    {
                        Comandos += ImpressaoEPL.FinalizaEtiqueta();
                        if (m != (QtdeEtiquetas - 1))
                        {
                            Comandos += ImpressaoEPL.IniciaEtiqueta((EtiquetaLayout.Temperatura ?? 7), (EtiquetaLayout.Velocidade ?? 3));
                        }
                    }
                }
            }
            // With Altura above zero, all rows were stacked in one label and are closed once here.
            // With Altura zero, the loop has already closed each row.
            if (EtiquetaLayout.Altura > 0)
                Comandos += ImpressaoEPL.FinalizaEtiqueta();
            else if (QtdeEtiquetas % EtiquetaLayout.QuantidadeEtiquetasLinha != 0 && EtiquetaLayout.Altura > 0)
                Comandos += ImpressaoEPL.FinalizaEtiqueta();
            // FinalizaArquivo is appended exactly once, after all labels, whatever the layout's
            // height.
            Comandos += ImpressaoEPL.FinalizaArquivo();
            return Comandos;
        }

        /// <summary>
        /// Builds TSPL commands for the Zetex TSPL model. Each row of labels is its own label sized
        /// by the layout's Largura and Altura. Only the horizontal position is offset by column,
        /// and the vertical position is the line's own value on every row.
        /// </summary>
        private string Gerar_TSPL(List<Entidades.Etiqueta> Etiquetas)
        {
            ImpressaoTSPL ImpressaoTSPL = new ImpressaoTSPL();
            int ColunaEtiqueta = 1;
            int LinhaEtiqueta = 1;
            decimal l, c;
            int m;
            int QtdeEtiquetas = Etiquetas.Count;
            string Codigo;
            int TextoPosI = 0;
            int TextoPosF = 0;
            string Texto = "";
            string TextoImprimir = "";
            string Comandos;
            // IniciaEtiqueta receives one label's Largura and Altura. Gerar_WPL and Gerar_DPL pass
            // the width of a whole row instead.
            Comandos = ImpressaoTSPL.IniciaEtiqueta(EtiquetaLayout.Largura, EtiquetaLayout.Altura);
            for (m = 0; m < QtdeEtiquetas; m++)
            {
                foreach (EtiquetaLinha etiquetaLinha in Etiquetas[m].EtiquetaLinhas)
                {
                    // Every row is a separate label here, so the vertical position gets no row
                    // offset.
                    l = (etiquetaLinha.PosicaoVertical);
                    c = etiquetaLinha.PosicaoHorizontal + ((ColunaEtiqueta - 1) * EtiquetaLayout.Largura);
                    switch (etiquetaLinha.TipoDados)
                    {
                        // Text handling matches Gerar_EPL: trim, strip accents, cut to the 1-based
                        // inclusive range, join prefix and suffix, and skip the line if nothing is
                        // left.
                        case TipoDados.Texto:
                            Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoPosI = etiquetaLinha.TextoPosicaoInicial - 1;
                            if (Texto.Length >= TextoPosI)
                            {
                                Texto = Texto.Substring(TextoPosI);
                                if (etiquetaLinha.TextoPosicaoFinal > 0)
                                {
                                    TextoPosF = etiquetaLinha.TextoPosicaoFinal - TextoPosI;
                                    if (Texto.Length > TextoPosF)
                                        Texto = Texto.Substring(0, TextoPosF);
                                }
                            }
                            else
                            {
                                Texto = "";
                            }
                            TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoTSPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                            etiquetaLinha.Fonte,
                                                            l,
                                                            c,
                                                            TextoImprimir);
                            }
                            break;
                        case TipoDados.CodigoBarra:
                            // Empty barcode text writes nothing. Otherwise each value is padded to
                            // the same per-type minimum lengths as in Gerar_EPL.
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                            {
                                switch (etiquetaLinha.CodigoBarrasTipo)
                                {
                                    case CodigoBarrasTipo.Code_128:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_13:
                                        Codigo = etiquetaLinha.Texto.PadLeft(13, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_14:
                                        Codigo = etiquetaLinha.Texto.PadLeft(14, '0');
                                        break;
                                    case CodigoBarrasTipo.I25:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    default:
                                        Codigo = "000000";
                                        break;
                                }
                                Comandos += ImpressaoTSPL.ImprimeCodigobarra(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.CodigoBarrasTipo,
                                                        etiquetaLinha.CodigoBarrasAltura,
                                                        l,
                                                        c,
                                                        Codigo);
                            }
                            break;
                        // The decimal formatting is written back into the line's Texto, and the
                        // joined string is sent untrimmed, as in Gerar_EPL.
                        case TipoDados.Numerico:
                            if (etiquetaLinha.NumeroCasasDecimais > 0)
                            {
                                etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto,
                                                                         etiquetaLinha.NumeroCasasDecimais,
                                                                         etiquetaLinha.NumeroCasasDecimais);
                            }
                            Comandos += ImpressaoTSPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.Fonte,
                                                        l,
                                                        c,
                                                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                                                        etiquetaLinha.Texto,
                                                        etiquetaLinha.TextoSufixo));
                            break;
                        // The TSPL QR call also receives the line's rotation, which the EPL
                        // variant does not take.
                        case TipoDados.QrCode:
                            Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoTSPL.ImprimeQRCode(etiquetaLinha.Rotacao,
                                                                       etiquetaLinha.CodigoBarrasAltura,
                                                                       l,
                                                                       c,
                                                                       TextoImprimir);
                            }
                            break;
                        default:
                            break;
                    }
                }
                // Every completed row is closed, including a short final one. A new label is
                // opened only if more labels follow, so the output ends on a close.
                ColunaEtiqueta++;
                if (ColunaEtiqueta > EtiquetaLayout.QuantidadeEtiquetasLinha || m == (QtdeEtiquetas - 1))
                {
                    LinhaEtiqueta++;
                    ColunaEtiqueta = 1;
                    Comandos += ImpressaoTSPL.FinalizaEtiqueta();
                    if (m != (QtdeEtiquetas - 1))
                    {
                        Comandos += ImpressaoTSPL.IniciaEtiqueta(EtiquetaLayout.Largura, EtiquetaLayout.Altura);
                    }
                }
            }
            // This extra close is written only when the label count is not a whole multiple of
            // QuantidadeEtiquetasLinha and a partial row was left open by the loop.
            if (QtdeEtiquetas % EtiquetaLayout.QuantidadeEtiquetasLinha != 0 && ColunaEtiqueta > 1)
                Comandos += ImpressaoTSPL.FinalizaEtiqueta();
            return Comandos;
        }

        /// <summary>
        /// Builds WPL commands for the Zetex WPL model with the same one-label-per-row scheme as
        /// Gerar_TSPL. The label is declared with the full row width. This switch has no QrCode
        /// case, so QR lines fall to the default and print nothing.
        /// </summary>
        private string Gerar_WPL(List<Entidades.Etiqueta> Etiquetas)
        {
            ImpressaoWPL ImpressaoWPL = new ImpressaoWPL();
            int ColunaEtiqueta = 1;
            int LinhaEtiqueta = 1;
            decimal l, c;
            int m;
            int QtdeEtiquetas = Etiquetas.Count;
            string Codigo;
            int TextoPosI = 0;
            int TextoPosF = 0;
            string Comandos;
            // The width passed is Largura times QuantidadeEtiquetasLinha, the span of a whole row.
            // For example, 3 labels of 400 give 1200, and Altura is passed unchanged.
            Comandos = ImpressaoWPL.IniciaEtiqueta(EtiquetaLayout.Largura * EtiquetaLayout.QuantidadeEtiquetasLinha,
                EtiquetaLayout.Altura);
            for (m = 0; m < QtdeEtiquetas; m++)
            {
                foreach (EtiquetaLinha etiquetaLinha in Etiquetas[m].EtiquetaLinhas)
                {
                    l = (etiquetaLinha.PosicaoVertical);
                    // The column offset puts each label of the row side by side inside the
                    // row-wide label. For example, Largura 400 and a line at 15 in column 2 give c
                    // = 415.
                    c = etiquetaLinha.PosicaoHorizontal + ((ColunaEtiqueta - 1) * EtiquetaLayout.Largura);
                    switch (etiquetaLinha.TipoDados)
                    {
                        case TipoDados.Texto:
                            // Texto and TextoImprimir are declared inside this section, and they
                            // are used only by the text case in this generator.
                            string Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoPosI = etiquetaLinha.TextoPosicaoInicial - 1;
                            if (Texto.Length >= TextoPosI)
                            {
                                Texto = Texto.Substring(TextoPosI);
                                if (etiquetaLinha.TextoPosicaoFinal > 0)
                                {
                                    TextoPosF = etiquetaLinha.TextoPosicaoFinal - TextoPosI;
                                    if (Texto.Length > TextoPosF)
                                        Texto = Texto.Substring(0, TextoPosF);
                                }
                            }
                            else
                            {
                                Texto = "";
                            }
                            string TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoWPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                            etiquetaLinha.Fonte,
                                                            l,
                                                            c,
                                                            TextoImprimir);
                            }
                            break;
                        // Empty barcode text writes nothing. Otherwise padding follows the same
                        // per-type lengths as the other printer generators.
                        case TipoDados.CodigoBarra:
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                            {
                                switch (etiquetaLinha.CodigoBarrasTipo)
                                {
                                    case CodigoBarrasTipo.Code_128:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_13:
                                        Codigo = etiquetaLinha.Texto.PadLeft(13, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_14:
                                        Codigo = etiquetaLinha.Texto.PadLeft(14, '0');
                                        break;
                                    case CodigoBarrasTipo.I25:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    default:
                                        Codigo = "000000";
                                        break;
                                }
                                Comandos += ImpressaoWPL.ImprimeCodigobarra(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.CodigoBarrasTipo,
                                                        etiquetaLinha.CodigoBarrasAltura,
                                                        l,
                                                        c,
                                                        Codigo);
                            }
                            break;
                        case TipoDados.Numerico:
                            // The formatted decimal value replaces the line's Texto, so the caller
                            // sees the change after the call.
                            if (etiquetaLinha.NumeroCasasDecimais > 0)
                            {
                                etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto,
                                                                         etiquetaLinha.NumeroCasasDecimais,
                                                                         etiquetaLinha.NumeroCasasDecimais);
                            }
                            Comandos += ImpressaoWPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.Fonte,
                                                        l,
                                                        c,
                                                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                                                        etiquetaLinha.Texto,
                                                        etiquetaLinha.TextoSufixo));
                            break;
                        default:
                            break;
                    }
                }
                // Each row is closed here, and a new row-wide label is opened only while labels
                // remain.
                ColunaEtiqueta++;
                if (ColunaEtiqueta > EtiquetaLayout.QuantidadeEtiquetasLinha || m == (QtdeEtiquetas - 1))
                {
                    LinhaEtiqueta++;
                    ColunaEtiqueta = 1;
                    Comandos += ImpressaoWPL.FinalizaEtiqueta();
                    if (m != (QtdeEtiquetas - 1))
                    {
                        Comandos += ImpressaoWPL.IniciaEtiqueta(EtiquetaLayout.Largura *
                            EtiquetaLayout.QuantidadeEtiquetasLinha,
                            EtiquetaLayout.Altura);
                    }
                }
            }
            // No terminator or extra close follows the loop, because the last row was closed
            // inside it.
            return Comandos;
        }

        /// <summary>
        /// Builds DPL commands for Datamax with the same row-per-label scheme and full-row width as
        /// Gerar_WPL. It adds a QR case that passes rotation, as Gerar_TSPL does.
        /// </summary>
        private string Gerar_DPL(List<Entidades.Etiqueta> Etiquetas)
        {
            ImpressaoDPL ImpressaoDPL = new ImpressaoDPL();
            int ColunaEtiqueta = 1;
            int LinhaEtiqueta = 1;
            decimal l, c;
            int m;
            int QtdeEtiquetas = Etiquetas.Count;
            string Codigo;
            int TextoPosI = 0;
            int TextoPosF = 0;
            string Comandos;
            // As in Gerar_WPL, the declared width covers the whole row, so 3 labels of 400 give
            // 1200.
            Comandos = ImpressaoDPL.IniciaEtiqueta(EtiquetaLayout.Largura *
                EtiquetaLayout.QuantidadeEtiquetasLinha,
                EtiquetaLayout.Altura);
            for (m = 0; m < QtdeEtiquetas; m++)
            {
                foreach (EtiquetaLinha etiquetaLinha in Etiquetas[m].EtiquetaLinhas)
                {
                    l = (etiquetaLinha.PosicaoVertical);
                    c = etiquetaLinha.PosicaoHorizontal + ((ColunaEtiqueta - 1) * EtiquetaLayout.Largura);
                    switch (etiquetaLinha.TipoDados)
                    {
                        case TipoDados.Texto:
                            // Texto and TextoImprimir are declared in this section, but C# gives
                            // the whole switch block one scope. The QrCode section below can
                            // therefore reuse them.
                            string Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoPosI = etiquetaLinha.TextoPosicaoInicial - 1;
                            if (Texto.Length >= TextoPosI)
                            {
                                Texto = Texto.Substring(TextoPosI);
                                if (etiquetaLinha.TextoPosicaoFinal > 0)
                                {
                                    TextoPosF = etiquetaLinha.TextoPosicaoFinal - TextoPosI;
                                    if (Texto.Length > TextoPosF)
                                        Texto = Texto.Substring(0, TextoPosF);
                                }
                            }
                            else
                            {
                                Texto = "";
                            }
                            string TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoDPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                            etiquetaLinha.Fonte,
                                                            l,
                                                            c,
                                                            TextoImprimir);
                            }
                            break;
                        case TipoDados.CodigoBarra:
                            // Empty barcode text writes nothing. The padding rules match the other
                            // printer generators.
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                            {
                                switch (etiquetaLinha.CodigoBarrasTipo)
                                {
                                    case CodigoBarrasTipo.Code_128:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_13:
                                        Codigo = etiquetaLinha.Texto.PadLeft(13, '0');
                                        break;
                                    case CodigoBarrasTipo.EAN_14:
                                        Codigo = etiquetaLinha.Texto.PadLeft(14, '0');
                                        break;
                                    case CodigoBarrasTipo.I25:
                                        Codigo = etiquetaLinha.Texto.PadLeft(6, '0');
                                        break;
                                    default:
                                        Codigo = "000000";
                                        break;
                                }
                                Comandos += ImpressaoDPL.ImprimeCodigobarra(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.CodigoBarrasTipo,
                                                        etiquetaLinha.CodigoBarrasAltura,
                                                        l,
                                                        c,
                                                        Codigo);
                            }
                            break;
                        case TipoDados.Numerico:
                            // Formatting a numeric line writes the result back into the caller's
                            // line before it is sent.
                            if (etiquetaLinha.NumeroCasasDecimais > 0)
                            {
                                etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto,
                                                                         etiquetaLinha.NumeroCasasDecimais,
                                                                         etiquetaLinha.NumeroCasasDecimais);
                            }
                            Comandos += ImpressaoDPL.ImprimeTexto(etiquetaLinha.Rotacao,
                                                        etiquetaLinha.Fonte,
                                                        l,
                                                        c,
                                                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                                                        etiquetaLinha.Texto,
                                                        etiquetaLinha.TextoSufixo));
                            break;
                        case TipoDados.QrCode:
                            // This section reuses Texto and TextoImprimir from the Texto section
                            // and assigns both before reading them. Values left over from an
                            // earlier line therefore never leak in.
                            Texto = "";
                            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                            TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                etiquetaLinha.TextoPrefixo,
                                Texto,
                                etiquetaLinha.TextoSufixo).Trim());
                            if (TextoImprimir.Length > 0)
                            {
                                Comandos += ImpressaoDPL.ImprimeQRCode(etiquetaLinha.Rotacao,
                                                                       etiquetaLinha.CodigoBarrasAltura,
                                                                       l,
                                                                       c,
                                                                       TextoImprimir);
                            }
                            break;
                        default:
                            break;
                    }
                }
                // Row bookkeeping matches Gerar_WPL: close each row, and open the next row-wide
                // label only when labels remain.
                ColunaEtiqueta++;
                if (ColunaEtiqueta > EtiquetaLayout.QuantidadeEtiquetasLinha || m == (QtdeEtiquetas - 1))
                {
                    LinhaEtiqueta++;
                    ColunaEtiqueta = 1;
                    Comandos += ImpressaoDPL.FinalizaEtiqueta();
                    if (m != (QtdeEtiquetas - 1))
                    {
                        Comandos += ImpressaoDPL.IniciaEtiqueta(EtiquetaLayout.Largura *
                            EtiquetaLayout.QuantidadeEtiquetasLinha,
                            EtiquetaLayout.Altura);
                    }
                }
            }
            // As in Gerar_WPL, no terminator follows, because the last row was already closed.
            return Comandos;
        }

        /// <summary>
        /// Draws the labels on PDF pages sized FolhaLargura by FolhaAltura millimetres and returns
        /// the finished file as a MemoryStream. Labels fill a row from left to right, and rows fill
        /// the page from the top down. A new page starts once CompletouPagina reports the page
        /// full. Layout values are millimetres, while iTextSharp works in points with its origin at
        /// the bottom-left, which is why values are converted and the row counter runs downward.
        /// </summary>
        private object Gerar_PDF(List<Entidades.Etiqueta> Etiquetas)
        {
            // This is a compile-time true, so label outlines are always drawn and
            // DesenhaCodigoBarras always receives true.
            const bool Desenhar = true;
            int ColunaEtiqueta = 1
                , LinhaEtiqueta = 1;
            try
            {
                // ImpressaoPDF draws strings, barcodes, QR codes and images on the content byte.
                // This method only works out positions and page breaks.
                var Draw = new ImpressaoPDF();
                using (var memStream = new MemoryStream())
                {
                    // MillimetersToPoints multiplies by 72/25.4, so a 210 mm sheet width becomes
                    // about 595.3 points.
                    var Doc = new Document(new Rectangle(Utilities.MillimetersToPoints((float)ConversorHelper.Double(
                        EtiquetaLayout.FolhaLargura)), Utilities.MillimetersToPoints((float)ConversorHelper.Double(
                        EtiquetaLayout.FolhaAltura))));
                    // The writer has to be attached before Doc.Open, and DirectContent is taken
                    // only after opening, so these three steps must stay in this order.
                    var Writer = PdfWriter.GetInstance(Doc, memStream);
                    Doc.Open();
                    PdfContentByte cb = Writer.DirectContent;

                    decimal i, j;
                    ColumnText columnText = new ColumnText(cb);
                    int QtdeEtiquetas = Etiquetas.Count();
                    int row = 0,
                        TextoPosF = 0,
                        TextoPosI = 0;
                    string TextoImprimir,
                        Texto = "";
                    decimal X, Y;
                    float Angulo;
                    // EtiqPorFolha is the number of rows per page: labels per page divided by
                    // labels per row. For example, 12 and 3 give 4.
                    int EtiqPorFolha = ConversorHelper.Int((decimal)
                            (EtiquetaLayout.QuantidadeEtiquetasPorPagina / EtiquetaLayout.QuantidadeEtiquetasLinha));
                    // Rows are counted from the top down. Starting at EtiqPorFolha places the
                    // first row highest on the page, because PDF y grows upward.
                    LinhaEtiqueta = EtiqPorFolha;
                    // row indexes labels, not grid rows. Grid placement comes only from
                    // ColunaEtiqueta and LinhaEtiqueta.
                    for (row = 0; row < QtdeEtiquetas; row++)
                    {
                        // i and j are the label's lower-left corner in millimetres. Each is a
                        // margin plus one label size and one gap for every earlier column, or for
                        // every row counted from the bottom. For example, MargemBase 10, Altura
                        // 30, EspacamentoVertical 5 and LinhaEtiqueta 4 give j = 10 + 90 + 15 =
                        // 115.
                        i = EtiquetaLayout.MargemEsquerda;
                        j = EtiquetaLayout.MargemBase;
                        if (ColunaEtiqueta > 1)
                        {
                            i = EtiquetaLayout.MargemEsquerda +
                            (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                            (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                        }
                        if (LinhaEtiqueta > 1)
                        {
                            j = EtiquetaLayout.MargemBase +
                                (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                        }
                        // Adds the label outline at i and j with the label's width and height, all
                        // converted to points.
                        if (Desenhar)
                            cb.Rectangle(Utilities.MillimetersToPoints((float)i),
                                Utilities.MillimetersToPoints((float)j),
                                Utilities.MillimetersToPoints((float)
                                    ConversorHelper.Double(EtiquetaLayout.Largura)),
                                Utilities.MillimetersToPoints((float)
                                    ConversorHelper.Double(EtiquetaLayout.Altura)));
                        Texto = "";
                        foreach (EtiquetaLinha etiquetaLinha in Etiquetas[row].EtiquetaLinhas)
                        {
                            // Rotacao maps to 0, 90, 180 or 270 degrees. Any other value keeps 0.
                            Angulo = 0;
                            switch (etiquetaLinha.Rotacao)
                            {
                                case Rotacao.Rotacao_Normal:
                                    Angulo = 0;
                                    break;
                                case Rotacao.Rotacao_90:
                                    Angulo = 90;
                                    break;
                                case Rotacao.Rotacao_180:
                                    Angulo = 180;
                                    break;
                                case Rotacao.Rotacao_270:
                                    Angulo = 270;
                                    break;
                                default:
                                    break;
                            }
                            switch (etiquetaLinha.TipoDados)
                            {
                                // Text is cut and joined exactly as in the printer generators, and
                                // the position is then computed per line.
                                case TipoDados.Texto:
                                    Texto = "";
                                    if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                        Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                                    TextoPosI = etiquetaLinha.TextoPosicaoInicial - 1;
                                    if (Texto.Length >= TextoPosI)
                                    {
                                        Texto = Texto.Substring(TextoPosI);
                                        if (etiquetaLinha.TextoPosicaoFinal > 0)
                                        {
                                            TextoPosF = etiquetaLinha.TextoPosicaoFinal - TextoPosI;
                                            if (Texto.Length > TextoPosF)
                                                Texto = Texto.Substring(0, TextoPosF);
                                        }
                                    }
                                    else
                                    {
                                        Texto = "";
                                    }
                                    TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                        etiquetaLinha.TextoPrefixo,
                                        Texto,
                                        etiquetaLinha.TextoSufixo).Trim());
                                    if (TextoImprimir.Length > 0)
                                    {
                                        // X and Y start from the line's offset within the label.
                                        // The margins and the same column and row shifts as i and
                                        // j are then added, giving millimetres on the page.
                                        X = etiquetaLinha.PosicaoHorizontal;
                                        Y = etiquetaLinha.PosicaoVertical;
                                        X = X + EtiquetaLayout.MargemEsquerda;
                                        Y = Y + EtiquetaLayout.MargemBase;
                                        if (ColunaEtiqueta > 1)
                                        {
                                            X = X + (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                                        }
                                        if (LinhaEtiqueta > 1)
                                        {
                                            Y = Y + (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                                        }
                                        // Text is drawn in Times-Roman at size Fonte. X and Y are
                                        // passed in millimetres, unlike the barcode, QR and image
                                        // calls below, which convert to points here.
                                        Draw.DesenhaString(cb,
                                            TextoImprimir,
                                            "Times-Roman",
                                            etiquetaLinha.Fonte,
                                            X,
                                            Y,
                                            0,
                                            Angulo);
                                    }
                                    break;
                                case TipoDados.CodigoBarra:
                                    if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                    {
                                        // The raw Texto is drawn as is, without the zero padding
                                        // the printer generators apply.
                                        X = etiquetaLinha.PosicaoHorizontal;
                                        Y = etiquetaLinha.PosicaoVertical;
                                        X = X + EtiquetaLayout.MargemEsquerda;
                                        Y = Y + EtiquetaLayout.MargemBase;
                                        if (ColunaEtiqueta > 1)
                                        {
                                            X = X + (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                                        }
                                        if (LinhaEtiqueta > 1)
                                        {
                                            Y = Y + (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                                        }
                                        Draw.DesenhaCodigoBarras(cb,
                                            etiquetaLinha.Texto,
                                            Desenhar,
                                            etiquetaLinha.CodigoBarrasTipo,
                                            Utilities.MillimetersToPoints((float)X),
                                            Utilities.MillimetersToPoints((float)Y),
                                            etiquetaLinha.CodigoBarrasAltura,
                                            Angulo);
                                    }
                                    break;
                                case TipoDados.Numerico:
                                    // The same in-place decimal formatting as the printer paths
                                    // rewrites the line's Texto, and the joined string is drawn
                                    // untrimmed.
                                    if (etiquetaLinha.NumeroCasasDecimais > 0)
                                    {
                                        etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto,
                                                                             etiquetaLinha.NumeroCasasDecimais,
                                                                             etiquetaLinha.NumeroCasasDecimais);
                                    }
                                    X = etiquetaLinha.PosicaoHorizontal;
                                    Y = etiquetaLinha.PosicaoVertical;
                                    X = X + EtiquetaLayout.MargemEsquerda;
                                    Y = Y + EtiquetaLayout.MargemBase;
                                    if (ColunaEtiqueta > 1)
                                    {
                                        X = X + (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                                            (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                                    }
                                    if (LinhaEtiqueta > 1)
                                    {
                                        Y = Y + (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                            (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                                    }
                                    Draw.DesenhaString(cb,
                                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                                        etiquetaLinha.Texto,
                                        etiquetaLinha.TextoSufixo),
                                        "Times-Roman",
                                        etiquetaLinha.Fonte,
                                        X,
                                        Y,
                                        0,
                                        Angulo);
                                    break;
                                // QR content is stripped of accents and joined with prefix and
                                // suffix but not cut to a range. It is skipped only when the
                                // result is empty.
                                case TipoDados.QrCode:
                                    Texto = "";
                                    if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                                        Texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());
                                    TextoImprimir = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}",
                                        etiquetaLinha.TextoPrefixo,
                                        Texto,
                                        etiquetaLinha.TextoSufixo).Trim());
                                    if (TextoImprimir.Length > 0)
                                    {
                                        X = etiquetaLinha.PosicaoHorizontal;
                                        Y = etiquetaLinha.PosicaoVertical;
                                        X = X + EtiquetaLayout.MargemEsquerda;
                                        Y = Y + EtiquetaLayout.MargemBase;
                                        if (ColunaEtiqueta > 1)
                                        {
                                            X = X + (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                                        }
                                        if (LinhaEtiqueta > 1)
                                        {
                                            Y = Y + (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                                (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                                        }
                                        Draw.DesenhaQRCode(cb,
                                            TextoImprimir,
                                            Utilities.MillimetersToPoints((float)X),
                                            Utilities.MillimetersToPoints((float)Y),
                                            etiquetaLinha.CodigoBarrasAltura,
                                            Angulo);
                                    }
                                    break;
                                case TipoDados.Imagem:
                                    // Only the PDF path handles images. A missing or empty byte
                                    // array draws nothing for the line.
                                    if (etiquetaLinha.Imagem == null || etiquetaLinha.Imagem.Length == 0)
                                        break;

                                    X = etiquetaLinha.PosicaoHorizontal;
                                    Y = etiquetaLinha.PosicaoVertical;
                                    X = X + EtiquetaLayout.MargemEsquerda;
                                    Y = Y + EtiquetaLayout.MargemBase;
                                    if (ColunaEtiqueta > 1)
                                    {
                                        X = X + (EtiquetaLayout.Largura * (ColunaEtiqueta - 1)) +
                                            (EtiquetaLayout.EspacamentoHorizontal * (ColunaEtiqueta - 1));
                                    }
                                    if (LinhaEtiqueta > 1)
                                    {
                                        Y = Y + (EtiquetaLayout.Altura * (LinhaEtiqueta - 1)) +
                                            (EtiquetaLayout.EspacamentoVertical * (LinhaEtiqueta - 1));
                                    }
                                    // DimensoesImagem and the rotation angle go to the drawing
                                    // helper together with the position in points.
                                    Draw.DesenhaImagem(cb,
                                        etiquetaLinha.Imagem,
                                        Utilities.MillimetersToPoints((float)X),
                                        Utilities.MillimetersToPoints((float)Y),
                                        etiquetaLinha.DimensoesImagem,
                                        Angulo);

                                    break;
                                default:
                                    break;
                            }
                        }
                        // A row is complete once the column reaches QuantidadeEtiquetasLinha. row
                        // + 1 is the number of labels drawn so far, and CompletouPagina compares
                        // it with the page capacity. Otherwise the next label moves one column
                        // right on the same row.
                        if (ColunaEtiqueta == EtiquetaLayout.QuantidadeEtiquetasLinha)
                        {
                            ColunaEtiqueta = 1;
                            if (Draw.CompletouPagina(row + 1, EtiquetaLayout.QuantidadeEtiquetasPorPagina))
                            {
                                // On a new page the row counter returns to the top row. Otherwise
                                // it moves one row down toward MargemBase.
                                Doc.NewPage();
                                LinhaEtiqueta = EtiqPorFolha;
                            }
                            else
                            {
                                LinhaEtiqueta--;
                            }
                        }
                        else
                        {
                            ColunaEtiqueta++;
                        }
                    }
                    // Closing the document writes out the remaining PDF content into memStream
                    // before its contents are returned.
                    Doc.Close();
                    // MemoryStream.ToArray still works after the stream has been closed. Wrapping
                    // the bytes in a new MemoryStream gives the caller a readable stream
                    // positioned at the start, which outlives the using block that disposes
                    // memStream.
                    return new MemoryStream(memStream.ToArray());
                }
            }
            catch (IOException ex)
            {

                // An IOException is rethrown as a new IOException with the same message and the
                // original as InnerException. Other exceptions are not caught and pass through
                // unchanged.
                throw new IOException(ex.Message, ex);
            }
        }
    }
}
