/*
 * Validates a settings object once and then exposes four file operations. Each operation builds a
 * new Transfer over the same settings and forwards the call. Construction throws
 * RegraDeNegocioException when the URL, mailbox, user or password is null or blank, so a returned
 * instance has all four set at that moment. The file name and bytes are not checked here; only the
 * operations that send them need them.
 */
using Jalritor.Integracoes.Finnet.Entidades;
using Jalritor.Integracoes.Finnet.Metodos;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Finnet
{
    public class Finnet
    {
        private Configuracao _configuracao;

        public Finnet(Configuracao configuracao)
        {
            _configuracao = configuracao;

            ValidarConfiguracoes();
        }

        public void EnviarArquivos()
        {
            Transfer transfer = new Transfer(_configuracao);
            transfer.Enviar();
        }

        public List<string> ListaArquivos()
        {
            Transfer transfer = new Transfer(_configuracao);
            return transfer.Listar();
        }

        public string ReceberArquivos()
        {
            Transfer transfer = new Transfer(_configuracao);
            return transfer.Receber();
        }

        public void ConfirmarArquivos()
        {
            Transfer transfer = new Transfer(_configuracao);
            transfer.Confirmar();
        }

        /// <summary>
        /// The checks run in the order URL, mailbox, user, password, and only the first blank field
        /// is reported.
        /// </summary>
        private void ValidarConfiguracoes()
        {
            if (string.IsNullOrWhiteSpace((_configuracao.UrlComunicacao)))
                throw new RegraDeNegocioException("URL de comunicação não informada no cadastro do banco.");

            if (string.IsNullOrWhiteSpace((_configuracao.CaixaPostal)))
                throw new RegraDeNegocioException("Caixa Postal não informada no cadastro do banco.");

            if (string.IsNullOrWhiteSpace((_configuracao.Usuario)))
                throw new RegraDeNegocioException("Usuário não informado no cadastro do banco.");

            if (string.IsNullOrWhiteSpace((_configuracao.Senha)))
                throw new RegraDeNegocioException("Senha não informada no cadastro do banco.");
        }
    }
}
