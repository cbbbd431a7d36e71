/*
 * Sends a document-signature request to PlugSign and converts the reply into domain objects. The
 * domain request is mapped to Model.SolicitacaoAssinatura and serialized. It is then posted to
 * /files/upload/requests with the Accept header and a bearer token. The response is deserialized
 * into SolicitacaoAssinaturaRetorno. A new SolicitacaoAssinatura is returned whose Solicitacoes
 * list holds one entry for each returned data item, and its other properties stay unset. There is
 * no try/catch here, so network and parsing errors reach the caller directly.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades;

namespace Jalritor.Integracoes.PlugSign.Solicitacoes
{
    internal class EnviarSolicitacoes
    {
        private ConfiguracoesPlugSign configuracoesPlugSign;

        internal EnviarSolicitacoes(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            this.configuracoesPlugSign = configuracoesPlugSign;
        }

        internal SolicitacaoAssinatura Enviar(SolicitacaoAssinatura solicitacaoAssinatura, string token)
        {
            // The result is a separate object, so the caller's request is not modified.
            SolicitacaoAssinatura solicitacaoAssinaturaRetorno = new SolicitacaoAssinatura();

            var json = MontaJsonSolicitacaoAssinatura(solicitacaoAssinatura);
            var resutado = PostSolicitacaoAssinatura(json,token);

            var solicitacaoAssinaturaRetornoJson = JsonHelper.DeserializeObject<Model.SolicitacaoAssinaturaRetorno>(resutado);

            solicitacaoAssinaturaRetorno.Solicitacoes = new List<SolicitacoesAssinatura>();

            // Each returned data item becomes one entry, in response order. A response without a
            // data array would throw here.
            foreach(var data in solicitacaoAssinaturaRetornoJson.data)
            {
                var solciatcao = new SolicitacoesAssinatura();
                solciatcao.IdSolicitacaoAssinaturaDocumento = data.id;
                solciatcao.ChaveSolicitacaoAssinatura = data.signing_key;
                solciatcao.ChaveDocumento = data.document;
                solciatcao.Destinatarios = data.email;
                solciatcao.DataEnvio = data.send_time;
                solciatcao.DataVencimento = data.expire_date;
                solciatcao.DataUltimaAlteracao = data.update_time;


                // The status is compared after upper-casing, so "signed" and "SIGNED" both match.
                // A status outside these four cases leaves Status unset, and a null status throws.
                switch (data.status.ToUpper())
                {
                    case "SIGNED":
                        solciatcao.Status = StatusAssinatura.Signed.RetornaIdDoEnumerado();
                        break;
                    case "PENDING":
                        solciatcao.Status = StatusAssinatura.Pending.RetornaIdDoEnumerado();
                        break;
                    case "CANCELLED":
                        solciatcao.Status = StatusAssinatura.Cancelled.RetornaIdDoEnumerado();
                        break;
                    case "DECLINED":
                        solciatcao.Status = StatusAssinatura.Declined.RetornaIdDoEnumerado();
                        break;
                }

                solicitacaoAssinaturaRetorno.Solicitacoes.Add(solciatcao);
            }

            return solicitacaoAssinaturaRetorno;
        }

        private string MontaJsonSolicitacaoAssinatura(SolicitacaoAssinatura solicitacaoAssinatura)
        {
            Model.SolicitacaoAssinatura solicitacao = new Model.SolicitacaoAssinatura();

            // Documento must be set, because its folder id, description and file content are read
            // here.
            solicitacao.folder = solicitacaoAssinatura.Documento.IdPasta;
            solicitacao.name = solicitacaoAssinatura.Documento.Descricao;
            solicitacao.file = solicitacaoAssinatura.Documento.Arquivo;
            solicitacao.email = solicitacaoAssinatura.Destinatarios;
            solicitacao.subject = solicitacaoAssinatura.Assunto;
            solicitacao.message = solicitacaoAssinatura.Mensagem;
            solicitacao.chain = solicitacaoAssinatura.EmailEmCadeia;
            // The expiry date is passed on as given, without parsing or reformatting.
            solicitacao.expire_date = solicitacaoAssinatura.DataVencimento;

            return JsonHelper.SerializeObject(solicitacao);
        }

        private string PostSolicitacaoAssinatura(string json, string token)
        {
            // Comunicacao joins this path with the configured UrlBase.
            string endPoint = "/files/upload/requests";
            ParameterHeader parameterHeader = PlugSignHelper.RetornaParameterHeader();

            // Adds the Accept header and then the bearer token before posting. The raw response
            // text is returned for Enviar to deserialize.
            var result = new Comunicacao(configuracoesPlugSign.UrlBase, endPoint, "")
                            .asParameterHeader(parameterHeader)
                            .asAuthenticationHeaderBaerer(token)
                            .PostJsonAsync(json, null);

            return result;
        }
    }
}
