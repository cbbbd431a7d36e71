using Jalritor.Util.Etiqueta.Entidades;
using System;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Builds command strings in the PPLA language of Argox printers. Its records have the same
    /// layout as DPL (rotation, font or barcode type, multipliers, size, row and column in tenths of
    /// a millimetre), so the record writers are DPL's; PPLA differs in how a label starts and in
    /// taking whole lines already placed on the page.
    /// </summary>
    class ImpressaoPPLA : ImpressaoDPL
    {
        internal string IniciaEtiqueta()
        {
            string retorno = string.Empty;
            retorno += string.Format("{0}m{1}", '\x02', Environment.NewLine);
            retorno += string.Format("{0}L{1}", '\x02', Environment.NewLine);
            retorno += string.Format("D11{0}", Environment.NewLine);
            return retorno;
        }

        /// <summary>
        /// Writes one line at the given row and column in millimetres, already shifted to the
        /// label's place in the row of labels.
        /// </summary>
        internal string ImprimeConteudoLinha(TipoDados tipoDados, EtiquetaLinha etiquetaLinha, int linha, int coluna)
        {
            string texto;
            switch (tipoDados)
            {
                case TipoDados.Texto:
                    texto = TextoImprimir(etiquetaLinha);
                    return texto.Length > 0 ? ImprimeTexto(etiquetaLinha.Rotacao, etiquetaLinha.Fonte, linha, coluna, texto) : string.Empty;
                case TipoDados.CodigoBarra:
                    if (string.IsNullOrEmpty(etiquetaLinha.Texto)) return string.Empty;
                    return ImprimeCodigobarra(etiquetaLinha.Rotacao, etiquetaLinha.CodigoBarrasTipo, etiquetaLinha.CodigoBarrasAltura,
                        linha, coluna, CodigoBarrasCompleto(etiquetaLinha));
                case TipoDados.Numerico:
                    if (etiquetaLinha.NumeroCasasDecimais > 0)
                        etiquetaLinha.Texto = FormatHelper.Valor(etiquetaLinha.Texto, etiquetaLinha.NumeroCasasDecimais, etiquetaLinha.NumeroCasasDecimais);
                    return ImprimeTexto(etiquetaLinha.Rotacao, etiquetaLinha.Fonte, linha, coluna,
                        string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo, etiquetaLinha.Texto, etiquetaLinha.TextoSufixo));
                case TipoDados.QrCode:
                    texto = TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo,
                        string.IsNullOrEmpty(etiquetaLinha.Texto) ? "" : TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim()),
                        etiquetaLinha.TextoSufixo).Trim());
                    return texto.Length > 0 ? ImprimeQRCode(etiquetaLinha.Rotacao, etiquetaLinha.CodigoBarrasAltura, linha, coluna, texto) : string.Empty;
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// The text of a text line as the other generators print it: without accents, cut to
        /// TextoPosicaoInicial..TextoPosicaoFinal (1-based, inclusive; a final of 0 or less means to the
        /// end), between prefix and suffix, trimmed.
        /// </summary>
        internal static string TextoImprimir(EtiquetaLinha etiquetaLinha)
        {
            string texto = "";
            if (!string.IsNullOrEmpty(etiquetaLinha.Texto))
                texto = TextoHelper.RetirarAcentos(etiquetaLinha.Texto.Trim());

            int posicaoInicial = etiquetaLinha.TextoPosicaoInicial - 1;
            if (texto.Length >= posicaoInicial)
            {
                texto = texto.Substring(posicaoInicial);
                if (etiquetaLinha.TextoPosicaoFinal > 0 && texto.Length > etiquetaLinha.TextoPosicaoFinal - posicaoInicial)
                    texto = texto.Substring(0, etiquetaLinha.TextoPosicaoFinal - posicaoInicial);
            }
            else
            {
                texto = "";
            }

            return TextoHelper.RetirarAcentos(string.Format("{0} {1} {2}", etiquetaLinha.TextoPrefixo, texto, etiquetaLinha.TextoSufixo).Trim());
        }

        /// <summary>
        /// The barcode value left-padded with zeros to the least length of its symbology.
        /// </summary>
        internal static string CodigoBarrasCompleto(EtiquetaLinha etiquetaLinha)
        {
            switch (etiquetaLinha.CodigoBarrasTipo)
            {
                case CodigoBarrasTipo.Code_128:
                case CodigoBarrasTipo.I25:
                    return etiquetaLinha.Texto.PadLeft(6, '0');
                case CodigoBarrasTipo.EAN_13:
                    return etiquetaLinha.Texto.PadLeft(13, '0');
                case CodigoBarrasTipo.EAN_14:
                    return etiquetaLinha.Texto.PadLeft(14, '0');
                default:
                    return "000000";
            }
        }
    }
}
