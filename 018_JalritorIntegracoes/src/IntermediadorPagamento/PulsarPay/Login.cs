/*
 * Obtains a PulsarPay API token by posting the configured pp_token and password to usuario/login
 * and storing the returned token in configuracao.TokenAPI. Other classes sharing the same
 * Configuracao then send it as their bearer token.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Jalritor.Util;
using System;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class Login
    {
        private Configuracao configuracao;
        internal Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;

            // Construction fails early when the Token or the Senha is empty, so the callers' retry
            // paths also throw here if these are missing.
            if (string.IsNullOrEmpty(this.configuracao.Token) || string.IsNullOrEmpty(this.configuracao.Senha)) throw new Exception("Dados de acesso ao PulsarPay não foram informados no cadastro do banco!");
        }

        internal void SolicitarTokenAcesso()
        {
            try
            {
                Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.Login MsgEntrada = new Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.Login();

                MsgEntrada.pp_token = configuracao.Token;
                MsgEntrada.password = configuracao.Senha;

                String MsgEntradaJSON = JsonHelper.SerializeObject(MsgEntrada);

                Comunicacao com = new Comunicacao(configuracao.BaseURL, "usuario/login", "");
                String Msg = com.PostJsonAsync(MsgEntradaJSON, null);

                LoginResponse loginResponse = JsonHelper.DeserializeObject<LoginResponse>(Msg);

                // The login request has no retry; any failure is rethrown with its message.
                configuracao.TokenAPI = loginResponse.token;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
