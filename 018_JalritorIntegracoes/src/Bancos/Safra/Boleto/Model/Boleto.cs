/*
 * Root of the request body. AjustaCampos only checks that the formatted agency has exactly five
 * characters and throws a RegraDeNegocioException otherwise.
 */
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class Boleto
    {
        public string agencia { get; set; }
        public int conta { get; set; }
        public Documento documento { get; set; }

        public void AjustaCampos()
        {
            if (agencia.ToString().Length != 5)
                throw new RegraDeNegocioException("Campo Agencia/Digito invalidos.");

        }
    }
}
