/*
 * Sends a remittance file through the Finnet integration, using the bank's payment-intermediary
 * URL, user, password and mailbox. After the send it updates the bank's intermediary sequence
 * numbers through GravarBancos on the same context. If either argument is null, nothing is sent
 * and nothing is saved.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.Boleto.Entidades;
using Jalritor.Integracoes.Finnet.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoRemessasRetornos.Finnet
{
    public class EnviarArquivos
    {
        DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, the class creates its own DataBaseEntities. GravarBancos then
        /// receives that same context.
        /// </summary>
        public EnviarArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Enviar(MV_Banco banco, MV_Arquivo arquivoRemessa)
        {
            try
            {
                if (banco != null && arquivoRemessa != null)
                {
                    // The file text is sent as UTF-8 bytes, so the name and content of the
                    // MV_Arquivo go out unchanged apart from encoding.
                    Configuracao fnt = new Configuracao()
                    {
                        UrlComunicacao = banco.IntermediadorPagamentoUrl,
                        Usuario = banco.IntermediadorPagamentoUsuario,
                        Senha = banco.IntermediadorPagamentoSenha,
                        CaixaPostal = banco.IntermediadorPagamentoCaixaPostal,
                        NomeArquivo = arquivoRemessa.Nome,
                        Conteudo = Encoding.UTF8.GetBytes(arquivoRemessa.Conteudo)
                    };
                    new Jalritor.Integracoes.Finnet.Finnet(fnt).EnviarArquivos();

                    // This runs only when EnviarArquivos returns without throwing, so a failed
                    // send leaves the sequence numbers as they were.
                    new GravarBancos(_db).AtualizarSequenciaisIntermediadorPagamento(banco);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught and rewrapped with the same message.
                // Every other exception type passes out unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
