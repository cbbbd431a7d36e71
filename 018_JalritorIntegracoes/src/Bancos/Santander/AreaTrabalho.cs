/*
 * Creates a Santander billing workspace with the configured beneficiary code as its only covenant
 * and returns the id the API gives it. The call reuses the bearer and application-key headers from
 * Santander.MontaParameterHeaders, so a token must already be in configuracao.Autenticacao.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Safra;
using Jalritor.Integracoes.Bancos.Santander.Model;
using Jalritor.Util.API;
using System;

namespace Jalritor.Integracoes.Bancos.Santander
{
    public class AreaTrabalho
    {
        private Configuracao _configuracao;
        public AreaTrabalho(Configuracao configuracao)
        {
            this._configuracao = configuracao;
        }

        public string Cadastrar()
        {
            string retorno = string.Empty;

            try
            {
                Comunicacao comunicacao = new Comunicacao(this._configuracao.URLAPIBoletos, "/collection_bill_management/v2/workspaces", "");

                Model.Workspace workspace = new Model.Workspace();
                // The Workspace constructor creates the covenants list, so Add is safe here.
                workspace.covenants.Add(new Model.Covenants() { code = this._configuracao.CodigoBeneficiario});

                string json = JsonHelper.SerializeObject(workspace);

                // Sent with the client certificate and the auth headers.
                string retornoWorkspace = comunicacao.asCertificado(this._configuracao.Certificado).asParameterHeader(new Santander(this._configuracao).MontaParameterHeaders()).PostJsonAsync(json);

                Model.Workspace response = JsonHelper.DeserializeObject<Model.Workspace>(retornoWorkspace);

                // This id becomes the path segment for the slip and cancel calls.
                retorno = response.id;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown with the same message, so callers cannot tell it apart
                // by exception type.
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }
    }
}
