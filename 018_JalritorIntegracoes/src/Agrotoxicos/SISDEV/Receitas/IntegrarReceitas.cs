/*
 * Sends prescriptions to SISDEV one at a time and reports a result for each. EnviarReceitas
 * decides for each prescription whether to cancel or register it. MontaJsonCancelamento or
 * MontaJsonCadastro then builds the JSON body, and PutCancelar or PostIncluir sends it with the
 * configured base URL and token. A non-numeric reply is thrown as an exception, caught in
 * EnviarReceitas, passed through SISDEVHelper.TrataErro and recorded as that prescription's
 * Motivo, so one failure does not stop the others.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Receitas.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Receitas
{
    internal class IntegrarReceitas
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarReceitas(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        /// <summary>
        /// Returns one ReceitaRetorno per input prescription, in input order.
        /// </summary>
        internal List<ReceitaRetorno> EnviarReceitas(List<Receita> receitas)
        {
            List<ReceitaRetorno> retorno = new List<ReceitaRetorno>();

            foreach (var receita in receitas)
            {
                bool integradoCancelamento = false;
                string erro = "";
                string json = "";

                try
                {
                    // Only a prescription that is already integrated and now cancelled goes to the
                    // cancellation PUT. Every other one, including an integrated prescription that
                    // is not cancelled, is posted again as a new registration.
                    if (receita.Integrada && receita.Cancelada)
                    {
                        // This is set before the call, so IntegradoCancelamento is true whenever a
                        // cancellation was attempted, even if the call then failed.
                        integradoCancelamento = true;
                        json = MontaJsonCancelamento(receita);
                        PutCancelar(json);
                    }
                    else
                    {
                        json = MontaJsonCadastro(receita);
                        PostIncluir(json);
                    }
                }
                catch (RegraDeNegocioException ex)
                {
                    erro = SISDEVHelper.TrataErro(ex.Message, Origem.IntegrarReceita, false);
                }
                catch (System.Net.WebException ex)
                {
                    erro = SISDEVHelper.TrataErro(ex, Origem.IntegrarReceita, false);
                }
                catch (Exception ex)
                {
                    erro = SISDEVHelper.TrataErro(ex.Message, Origem.IntegrarReceita, false);
                }
                finally
                {
                    // These two texts reach this point as exception messages from a non-numeric
                    // reply, yet they mean the record exists on the server, so they are treated as
                    // success.
                    if (erro.Equals("Já possui um lançamento com essa ART e RECEITA") 
                        || erro.Equals("Registro salvo com sucesso"))
                        erro = "";

                    ReceitaRetorno receitaRetorno = new ReceitaRetorno();
                    receitaRetorno.CodReceitaAgronomica = receita.CodReceitaAgronomica;
                    // Success is decided only by the error text being empty after the mapping
                    // above.
                    receitaRetorno.Integrado = erro == "";
                    receitaRetorno.IntegradoCancelamento = integradoCancelamento;
                    receitaRetorno.Motivo = erro;
                    retorno.Add(receitaRetorno);
                }
            }

            return retorno;
        }


        private string MontaJsonCadastro(Receita receita)
        {
            ReceitaIncluir receitaIncluir = new ReceitaIncluir();
            receitaIncluir.nrReceita = receita.NumeroReceita;
            receitaIncluir.nrArt = receita.NumeroARTTRT;
            receitaIncluir.cpfAgronomo = receita.CPFTecnico;

            foreach (var dia in receita.Diagnosticos)
            {
                int? codCultura = Evvavex.Util.ConversorHelper.Int(dia.CodigoIntegracaoCultura);
                // A culture code of 0 is sent as null instead. For example, "15" stays 15, while
                // "0" becomes null.
                codCultura = codCultura == 0 ? null : codCultura;

                itens item = new itens()
                {
                    codRegMapaAgrotoxico = Evvavex.Util.ConversorHelper.Int(dia.RegistroMAPA),
                    codUnidadeMedida = Evvavex.Util.ConversorHelper.Int(dia.CodigoIntegracaoUnidadeAreaTratar),
                    codTipoAplicacao = dia.CodigoIntegracaoTipoAplicacao,
                    codCultura = codCultura,
                    codPraga = Evvavex.Util.ConversorHelper.Int(dia.CodigoIntegracaoDiagnostico),
                    quantidade = dia.Quantidade,
                    areaTratada = dia.AreaTratar
                };
                // Each diagnosis becomes one item, so a prescription with no diagnoses is sent
                // with an empty list.
                receitaIncluir.itens.Add(item);
            }

            return JsonHelper.SerializeObject(receitaIncluir);
        }

        private string MontaJsonCancelamento(Receita receita)
        {
            ReceitaCancelar receitaCancelar = new ReceitaCancelar();
            receitaCancelar.nrReceita = receita.NumeroReceita;
            receitaCancelar.nrArt = receita.NumeroARTTRT;
            receitaCancelar.motivoCancelamento = receita.MotivoCancelamento;
            return JsonHelper.SerializeObject(receitaCancelar);
        }


        private void PostIncluir(string json)
        {
            string path = "/receituarioAgronomico";

            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();

            var response = new Comunicacao(_configuracoesSISDEV.UrlBase, path, "")
                .asParameterHeader(header)
                .asAuthenticationHeaderBasic(_configuracoesSISDEV.Token)
                .PostJsonAsync(json, null);

            // The service answers success with a number. Any other text becomes the exception
            // message that EnviarReceitas records as the prescription's Motivo.
            if (!Evvavex.Util.ConversorHelper.IsNumeric(response))
                throw new Exception(response);
        }

        private void PutCancelar(string json)
        {
            string path = "/receituarioAgronomico";

            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();

            var response = new Comunicacao(_configuracoesSISDEV.UrlBase, path, "")
                .asParameterHeader(header)
                .asAuthenticationHeaderBasic(_configuracoesSISDEV.Token)
                .PutJsonAsync(json, null);

            // Applies the same numeric-reply check as PostIncluir.
            if (!Evvavex.Util.ConversorHelper.IsNumeric(response))
                throw new Exception(response);
        }
    }
}
