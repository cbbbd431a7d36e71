/*
 * Checks a WhatsApp send request before it goes out, and rewrites the phone number in place when
 * it lacks the 55 prefix. Validar runs the number check first and then the origin check. Before
 * rethrowing any RegraDeNegocioException, it sets ErroValidacao on the shared parameters.
 */
using System.Text.RegularExpressions;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Validacoes
{
    public class ValidaEnvioWhatsapp
    {
        private readonly ParametrosEnvioMensagem _parametros;

        public ValidaEnvioWhatsapp(ParametrosEnvioMensagem parametros)
        {
            _parametros = parametros;
        }

        /// <summary>
        /// Returns true or throws; it never returns false.
        /// </summary>
        public bool Validar()
        {
            try
            {
                ValidarNumero();

                ValidarOrigemContato();
            }
            catch (RegraDeNegocioException)
            {
                _parametros.ErroValidacao = true;

                throw;
            }
            
            return true;
        }

        private void ValidarNumero()
        {
            // Accepts exactly 13 digits starting with 55. "11987654321" fails, becomes
            // "5511987654321" and passes. "1187654321" becomes "551187654321", which has twelve
            // digits and is rejected, because the prefix is added only once.
            var expressao = new Regex(@"^55\d{11}$");

            if (!expressao.IsMatch(_parametros.TelefoneDestinatario))
                _parametros.TelefoneDestinatario = "55" + _parametros.TelefoneDestinatario;

            if (!expressao.IsMatch(_parametros.TelefoneDestinatario))
                throw new RegraDeNegocioException("O celular do cliente está no formato inválido, não foi possível enviar a mensagem.");
        }

        private void ValidarOrigemContato()
        {
            if (_parametros.OrigemContato == null) throw new RegraDeNegocioException("Necessário informar a origem do contato para o envio da mensagem.");

            // Cliente needs a client code, Funcionario a staff code, and Telefone both a client
            // code and a phone code, each above zero after Int(). Origins without a case here,
            // such as Usuario and Avulso, pass with no code check.
            switch (_parametros.OrigemContato)
            {
                case OrigemContato.Cliente:
                    if (_parametros.CodClientes.Int() <= 0) throw new RegraDeNegocioException("Para o contato de origem cliente é necessário informar o código do cliente.");
                    break;
                case OrigemContato.Funcionario:
                    if (_parametros.CodFuncionarios.Int() <= 0) throw new RegraDeNegocioException("Para o contato de origem funcionário é necessário informar o código do funcionário.");
                    break;
                case OrigemContato.Telefone:
                    if (_parametros.CodClientes.Int() <= 0 || _parametros.CodTelefones.Int() <= 0) throw new RegraDeNegocioException("Para o contato de origem telefone é necessário informar o código do cliente e telefone.");
                    break;
            }
        }
    }
}
