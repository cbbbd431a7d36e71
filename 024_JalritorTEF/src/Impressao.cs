/*
 * Builds the receipt text to print from a parsed RetornoTransacao. MontarImpresao puts the
 * customer-side text in FirstVia and the establishment-side text in SecondVia, and ViasComprovante
 * selects which of the two are filled. ViaUnicaOuCliente picks the customer way or the single way
 * by the customer way's size.
 */
using Jalritor.TEF.Entidades;
using Evvavex.Util;

namespace Jalritor.TEF
{
    class Impressao
    {
        public Entidades.Impressao MontarImpresao(ref RetornoTransacao retornoTransacao)
        {
            Entidades.Impressao impressao = new Entidades.Impressao();

            // FirstVia is built when ViasComprovante is null, 1 or 3. With 2 it stays unset, and
            // so does any other value such as 0.
            if (!(retornoTransacao.ViasComprovante.HasValue && ConversorHelper.Int(retornoTransacao.ViasComprovante) != 1) || ConversorHelper.Int(retornoTransacao.ViasComprovante) == 3)
            {
                if (retornoTransacao.Comando.Equals("CRT"))
                {
                    // For CRT, the reduced receipt is used only if its size is non-zero and its
                    // text contains "VALOR" in any case. Otherwise the customer or single way is
                    // used. Commands other than CRT, ADM and CNC leave FirstVia unset.
                    if (ConversorHelper.Int(retornoTransacao.TamanhoCupomReduzido) != 0)
                    {
                        if (retornoTransacao.ComprovanteReduzido.ToString().ToUpper().Contains("VALOR"))
                        {
                            impressao.FirstVia = retornoTransacao.ComprovanteReduzido.ToString();
                        }
                        else
                        {
                            impressao.FirstVia = ViaUnicaOuCliente(ref retornoTransacao);
                        }
                    }
                    else
                    {
                        impressao.FirstVia = ViaUnicaOuCliente(ref retornoTransacao);
                    }
                }
                else if (retornoTransacao.Comando.Equals("ADM") || retornoTransacao.Comando.Equals("CNC"))
                {
                    impressao.FirstVia = ViaUnicaOuCliente(ref retornoTransacao);
                }
            }

            // SecondVia is built when ViasComprovante is null, 2 or 3. A non-zero establishment
            // size selects the establishment way, and otherwise the single way is used.
            if (!(retornoTransacao.ViasComprovante.HasValue && ConversorHelper.Int(retornoTransacao.ViasComprovante) != 2) || ConversorHelper.Int(retornoTransacao.ViasComprovante) == 3)
            {
                if (ConversorHelper.Int(retornoTransacao.TamanhoViaEstabelecimento) != 0)
                    impressao.SecondVia = retornoTransacao.ComprovanteEstabelecimento.ToString();
                else
                    impressao.SecondVia = retornoTransacao.ComprovanteViaUnica.ToString();
            }

            return impressao;
        }

        /// <summary>
        /// Returns the customer way when its size is greater than zero, otherwise the single way.
        /// </summary>
        string ViaUnicaOuCliente(ref RetornoTransacao retornoTransacao)
        {
            if (ConversorHelper.Int(retornoTransacao.TamanhoViaCliente) > 0)
                return retornoTransacao.ComprovanteCliente.ToString();
            else
                return retornoTransacao.ComprovanteViaUnica.ToString();
        }
    }
}
