using System;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// Builds command strings in the EPL2 language (Zebra, Elgin and Bematech printers). Positions
    /// arrive in millimetres and are written in dots of a 203 dpi head (8 dots a millimetre).
    /// </summary>
    class ImpressaoEPL
    {
        private const int PontosPorMilimetro = 8;

        /// <summary>
        /// Clears the image buffer and sets the print darkness (D, from the heat 1 to 10) and the
        /// speed (S, 1 to 6).
        /// </summary>
        internal string IniciaEtiqueta(int temperatura, int velocidade)
        {
            string retorno = string.Empty;
            retorno += Environment.NewLine;
            retorno += string.Format("N{0}", Environment.NewLine);
            retorno += string.Format("D{0}{1}", temperatura, Environment.NewLine);
            retorno += string.Format("S{0}{1}", velocidade, Environment.NewLine);
            return retorno;
        }

        internal string FinalizaEtiqueta()
        {
            return string.Format("P1{0}", Environment.NewLine);
        }

        /// <summary>
        /// Ends the job with an empty line, which EPL takes as the end of the last command.
        /// </summary>
        internal string FinalizaArquivo()
        {
            return Environment.NewLine;
        }

        internal string Rotacao(Rotacao rotacao)
        {
            switch (rotacao)
            {
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_90:
                    return "1";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_180:
                    return "2";
                case Jalritor.Util.Etiqueta.Rotacao.Rotacao_270:
                    return "3";
                default:
                    return "0";
            }
        }

        internal string CodigoBarraTipo(CodigoBarrasTipo codigoBarraTipo)
        {
            switch (codigoBarraTipo)
            {
                case CodigoBarrasTipo.EAN_13:
                    return "E30";
                case CodigoBarrasTipo.I25:
                case CodigoBarrasTipo.EAN_14:
                    return "2";
                default:
                    return "1";
            }
        }

        /// <summary>
        /// Picks the resident font nearest to the size in points: 1 (smallest) to 5 (largest).
        /// </summary>
        internal string Fonte(int tamanho)
        {
            if (tamanho <= 5) return "1";
            if (tamanho <= 6) return "2";
            if (tamanho <= 8) return "3";
            if (tamanho <= 12) return "4";
            return "5";
        }

        internal string ImprimeTexto(Rotacao rotacao, int fonte, decimal linha, decimal coluna, string texto)
        {
            return string.Format("A{0},{1},{2},{3},1,1,N,\"{4}\"{5}", Pontos(coluna), Pontos(linha), Rotacao(rotacao), Fonte(fonte),
                Escapa(texto), Environment.NewLine);
        }

        internal string ImprimeCodigobarra(Rotacao rotacao, CodigoBarrasTipo codigoBarraTipo, int altura, decimal linha, decimal coluna, string texto)
        {
            return string.Format("B{0},{1},{2},{3},2,5,{4},B,\"{5}\"{6}", Pontos(coluna), Pontos(linha), Rotacao(rotacao),
                CodigoBarraTipo(codigoBarraTipo), Pontos(altura), Escapa(texto), Environment.NewLine);
        }

        /// <summary>
        /// A QR code of about the given side in millimetres: the module size is the side in dots
        /// over the 29 modules of a small symbol, at least 1.
        /// </summary>
        internal string ImprimeQRCode(int altura, decimal linha, decimal coluna, string texto)
        {
            int modulo = Math.Max(1, Math.Min(99, Pontos(altura) / 29));
            return string.Format("b{0},{1},Q,m2,s{2},eM,iA,\"{3}\"{4}", Pontos(coluna), Pontos(linha), modulo, Escapa(texto), Environment.NewLine);
        }

        private int Pontos(decimal milimetros)
        {
            return ConversorHelper.Int(milimetros * PontosPorMilimetro);
        }

        /// <summary>
        /// Backslashes and quotes inside a quoted field are sent escaped with a backslash.
        /// </summary>
        private string Escapa(string texto)
        {
            return (texto ?? string.Empty).Replace("\\", "\\\\").Replace("\"", "\\\"");
        }
    }
}
