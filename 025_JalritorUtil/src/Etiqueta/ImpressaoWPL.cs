using System;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Builds command strings in the WPL language of Zetex printers, which takes the ZPL command
    /// set: a label runs from ^XA to ^XZ and each field is placed with ^FO and closed with ^FS.
    /// Positions arrive in millimetres and are written in dots of a 203 dpi head (8 dots a millimetre).
    /// </summary>
    class ImpressaoWPL
    {
        private const int PontosPorMilimetro = 8;

        internal string IniciaEtiqueta(decimal larguraEtiqueta, decimal alturaEtiqueta)
        {
            string retorno = string.Format("^XA{0}", Environment.NewLine);
            retorno += string.Format("^CI28{0}", Environment.NewLine);
            retorno += string.Format("^PW{0}{1}", Pontos(larguraEtiqueta), Environment.NewLine);
            if (alturaEtiqueta > 0)
                retorno += string.Format("^LL{0}{1}", Pontos(alturaEtiqueta), Environment.NewLine);
            return retorno;
        }

        internal string FinalizaEtiqueta()
        {
            return string.Format("^PQ1{0}^XZ{0}", Environment.NewLine);
        }

        internal string Rotacao(Rotacao rotacao)
        {
            switch (rotacao)
            {
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_90:
                    return "R";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_180:
                    return "I";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_270:
                    return "B";
                default:
                    return "N";
            }
        }

        /// <summary>
        /// The scalable font 0 at the size in points (a point is 203/72 dots), at least 10 dots.
        /// </summary>
        internal string ImprimeTexto(Rotacao rotacao, int fonte, decimal linha, decimal coluna, string texto)
        {
            int altura = Math.Max(10, fonte * 203 / 72);
            return string.Format("^FO{0},{1}^A0{2},{3},{3}{4}^FS{5}", Pontos(coluna), Pontos(linha), Rotacao(rotacao), altura,
                Escapa(texto), Environment.NewLine);
        }

        internal string ImprimeCodigobarra(Rotacao rotacao, CodigoBarrasTipo codigoBarraTipo, int altura, decimal linha, decimal coluna, string texto)
        {
            string r = Rotacao(rotacao);
            string comando;
            switch (codigoBarraTipo)
            {
                case CodigoBarrasTipo.EAN_13:
                    comando = string.Format("^BE{0},{1},Y,N", r, Pontos(altura));
                    break;
                case CodigoBarrasTipo.I25:
                case CodigoBarrasTipo.EAN_14:
                    comando = string.Format("^B2{0},{1},Y,N,N", r, Pontos(altura));
                    break;
                default:
                    comando = string.Format("^BC{0},{1},Y,N,N", r, Pontos(altura));
                    break;
            }
            return string.Format("^FO{0},{1}^BY2{2}{3}^FS{4}", Pontos(coluna), Pontos(linha), comando, Escapa(texto), Environment.NewLine);
        }

        private int Pontos(decimal milimetros)
        {
            return ConversorHelper.Int(milimetros * PontosPorMilimetro);
        }

        /// <summary>
        /// The field data (^FD). ^ and ~ start commands, so when the text holds them it is sent with
        /// those characters in hexadecimal (^FH).
        /// </summary>
        private string Escapa(string texto)
        {
            texto = texto ?? string.Empty;
            if (texto.IndexOf('^') < 0 && texto.IndexOf('~') < 0) return "^FD" + texto;
            return "^FH_^FD" + texto.Replace("_", "_5F").Replace("^", "_5E").Replace("~", "_7E");
        }
    }
}
