using System.Drawing;
using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    public static class TextoHelper
    {
        public static string PreencheStringComBranco(string texto, int larguraTotal, bool ladoEsquerdo, Font fonte)
        {
            string retorno = string.Empty;

            //pega o tamanho do espaco, pois o mesmo fica com uma largura dependendo do caractere
            int larguraEspaco = RetornaLarguraTexto(" ", fonte);
            // MeasureText adds padding, so two spaces minus one gives the extra width of each
            // space after the first. If " " is 10 and "  " is 13, the first space counts 10 and
            // each later one 3.
            int larguraEspacoExceto = RetornaLarguraTexto("  ", fonte) - RetornaLarguraTexto(" ", fonte);

            string preenchimento = string.Empty;
            int retornoEspacos;

            int larguraTexto = RetornaLarguraTexto(texto, fonte);
            if (larguraTexto > larguraTotal)
            {
                int i = 0;
                int larguraLinha = 0;
                string linha = string.Empty;

                // Adds one character at a time. When the line grows too wide, the last character
                // is dropped and i is stepped back so that character starts the next line; a
                // single character wider than the line stays on a line of its own. i == Length
                // flushes the rest.
                while (i <= texto.Length)
                {
                    linha += Evvavex.Util.TextoHelper.Substring(texto, i, 1);
                    larguraLinha = RetornaLarguraTexto(linha, fonte);

                    if (larguraLinha > larguraTotal || i == texto.Length)
                    {
                        if (i < texto.Length && linha.Length > 1)
                        {
                            linha = Evvavex.Util.TextoHelper.Substring(linha, 0, linha.Length - 1);
                            i--;
                        }

                        //Adiciona um espacamente, pois as letras s podem estar colandas nas das paginas
                        linha = linha + " ";

                        retornoEspacos = larguraTotal - RetornaLarguraTexto(linha, fonte);
                        // Adds spaces while the total is below the remaining width, so it may
                        // overshoot by one space.
                        for (int b = 0; retornoEspacos > b; b += b == 0 ? larguraEspaco : larguraEspacoExceto)
                        {
                            preenchimento += " ";
                        }

                        if (ladoEsquerdo)
                            linha += preenchimento;
                        else
                            linha = preenchimento + linha;

                        // Lines are joined with no separator, each padded to larguraTotal.
                        retorno += linha;
                        linha = string.Empty;
                        preenchimento = string.Empty;
                    }
                    i++;
                }
            }
            else
            {
                retornoEspacos = larguraTotal - RetornaLarguraTexto(texto, fonte);
                for (int a = 0; retornoEspacos > a; a += a == 0 ? larguraEspaco : larguraEspacoExceto)
                {
                    preenchimento += " ";
                }

                if (ladoEsquerdo)
                    texto += preenchimento;
                else
                    texto = preenchimento + texto;

                retorno = texto;
            }

            return retorno;
        }

        public static int RetornaLarguraTexto(string Texto, Font fonte)
        {
            Size textSize = new Size();

            textSize = TextRenderer.MeasureText(Texto, fonte);

            return textSize.Width;
        }
    }
}
