/*
 * Builds printer command text for one label as plain strings. IniciaEtiqueta opens the job, and
 * ImprimeTexto, ImprimeCodigobarra and ImprimeQRCode each return one field record.
 * FinalizaEtiqueta closes the job, so callers concatenate the results in that order. Positions and
 * sizes arrive as decimals and are scaled to integer tenths and zero-padded into fixed-width
 * fields. Rotacao and CodigoBarraTipo translate enums into the single characters these records
 * start with, and the class keeps no state between calls.
 */
using System;

namespace Jalritor.Util.Etiqueta
{
    class ImpressaoDPL
    {
        internal string IniciaEtiqueta(decimal larguraEtiqueta, decimal alturaEtiqueta)
        {
            string retorno = string.Empty;
            // Each header command is prefixed by the 0x02 control character and ends with
            // Environment.NewLine, except the two plain lines H16 and D11.
            retorno += string.Format("{0}L{1}", '\x02', Environment.NewLine);
            retorno += string.Format("{0}m{1}", '\x02', Environment.NewLine);
            retorno += string.Format("H16{0}", Environment.NewLine);
            retorno += string.Format("D11{0}", Environment.NewLine);
            // The height command is emitted only for a positive height; zero or a negative value
            // leaves it out entirely.
            if (alturaEtiqueta > 0)
            {
                // Height is multiplied by 10, passed through TextoHelper.Substring from index 0
                // with length 4, then padded to four digits, e.g. 50.5 becomes 505 and then
                // "0505".
                retorno += string.Format("{0}c{1}{2}", '\x02', TextoHelper.Substring((ConversorHelper.Int(alturaEtiqueta * 10)).ToString(), 0, 4).PadLeft(4,'0'), Environment.NewLine);
            }

            return retorno;
        }

        internal string FinalizaEtiqueta()
        {
            string retorno = string.Empty;
            // These closing lines come after all field records, so callers must append this string
            // last.
            retorno += string.Format("Q0001{0}", Environment.NewLine);
            retorno += string.Format("E{0}", Environment.NewLine);
            return retorno;
        }

        internal string Rotacao(Rotacao rotacao)
        {
            // Any Rotacao value outside the four listed cases yields "0".
            string retorno = "0";
            switch (rotacao)
            {
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_Normal:
                    retorno = "1";
                    break;
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_90:
                    retorno = "2";
                    break;
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_180:
                    retorno = "3";
                    break;
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_270:
                    retorno = "4";
                    break;
                default:
                    break;
            }
            return retorno;
        }

        internal string CodigoBarraTipo(CodigoBarrasTipo codigoBarraTipo)
        {
            string retorno = "E";
            switch (codigoBarraTipo)
            {
                case CodigoBarrasTipo.Code_128:
                    retorno = "E";
                    break;
                case CodigoBarrasTipo.EAN_13:
                    retorno = "F";
                    break;
                // I25 and EAN_14 share the code "D"; Code_128 and any unlisted type both yield
                // "E".
                case CodigoBarrasTipo.I25:
                case CodigoBarrasTipo.EAN_14:
                    retorno = "D";
                    break;
                default:
                    break;
            }
            return retorno;
        }

        internal string ImprimeTexto(Rotacao Rotacao, int fonte, decimal Linha, decimal Coluna, string Texto)
        {
            string retorno = string.Empty;
            string R = this.Rotacao(Rotacao);
            // Row and column are scaled to tenths and padded to four digits, e.g. Linha 12.3 gives
            // "0123"; PadLeft does not truncate, so a scaled value above 9999 yields five digits
            // and shifts every following field.
            string L = (ConversorHelper.Int(Linha * 10)).ToString().PadLeft(4, '0');
            string C = (ConversorHelper.Int(Coluna * 10)).ToString().PadLeft(4, '0');
            string F = (ConversorHelper.Int(fonte)).ToString().PadLeft(3, '0');

            // Record layout is rotation char, fixed 9, 1, 1, three-digit font, row, column, then
            // the text, e.g. rotation Normal, font 2, row 12.3 and column 5 give "1911002" +
            // "0123" + "0050" + text.
            retorno = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", R, 9, 1, 1, F, L, C, Texto, Environment.NewLine);

            return retorno;
        }
        internal string ImprimeCodigobarra(Rotacao rotacao, CodigoBarrasTipo codigoBarraTipo, int altura, decimal posicaoLinha, decimal posicaoColuna, string texto)
        {
            string retorno = string.Empty;
            string R = this.Rotacao(rotacao);
            string T = this.CodigoBarraTipo(codigoBarraTipo);
            // Height is multiplied by 8 and padded to three digits, e.g. 10 becomes "080".
            string A = (ConversorHelper.Int(altura * 8)).ToString().PadLeft(3, '0');
            string L = (ConversorHelper.Int(posicaoLinha * 10)).ToString().PadLeft(4, '0');
            string C = (ConversorHelper.Int(posicaoColuna * 10)).ToString().PadLeft(4, '0');

            // Same layout as a text record, but with the barcode type letter in place of 9 and
            // fixed 5 and 2 before the height.
            retorno = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", R, T, 5, 2, A, L, C, texto, Environment.NewLine);

            return retorno;
        }
        internal string ImprimeQRCode(Rotacao rotacao, int altura, decimal posicaoLinha, decimal posicaoColuna, string texto)
        {
            string retorno = string.Empty;
            string R = this.Rotacao(rotacao);
            // A is not padded, and the format below writes it twice in a row.
            int A = ConversorHelper.Int(altura);
            string L = (ConversorHelper.Int(posicaoLinha * 10)).ToString().PadLeft(4, '0');
            string C = (ConversorHelper.Int(posicaoColuna * 10)).ToString().PadLeft(4, '0');

            // Unlike the other records this one ends with two carriage returns instead of
            // Environment.NewLine, e.g. rotation Normal and altura 4 give "1W1d44000" followed by
            // row, column and text.
            retorno = string.Format("{0}{1}{2}{2}{3}{4}{5}{6}{7}{7}", R, "W1d", A, "000", L, C, texto, '\r');

            return retorno;
        }
    }
}
