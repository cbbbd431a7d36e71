/*
 * Sends a batch of prescriptions to SIGEN, posting either a cancellation or an inclusion for each
 * one. One session is obtained before the loop and shared by every request through a header built
 * from it. MontaJsonCadastro merges diagnostics per product before serializing. Errors are caught
 * per prescription and turned into text, so one failure doesn't stop the batch. Each input yields
 * one ReceitaRetorno reporting success, whether the cancel path was taken, and the error message.
 */
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Login;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Login.Model;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Receitas.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Receitas
{
    class IntegrarReceitas
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN;
        internal IntegrarReceitas(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal List<ReceitaRetorno> EnviarReceitas(List<Integracoes.Agrotoxicos.Entidades.Receita> receitas)
        {
            var listaRetorno = new List<ReceitaRetorno>();
            // This call sits outside the per-prescription try, so if it throws, the whole method
            // throws and no results are returned.
            var loginResponse = new Login.Login(_configuracoesSIGEN).GetSessionID(Origem.IntegrarReceita);

            foreach (var receita in receitas)
            {
                // These are reset on every iteration so that one prescription's error or path
                // never leaks into the next result.
                var cancelar = false;
                var erro = "";
                var json = "";
                try
                {
                    // Only prescriptions that are both already integrated and cancelled take the
                    // cancel path. Every other one, including a cancelled one that was never
                    // integrated, is sent for inclusion.
                    if (receita.Integrada && receita.Cancelada)
                    {
                        cancelar = true;
                        json = MontaJsonCancelamento(receita);
                        PostCancelar(json, loginResponse);
                    }
                    else
                    {
                        json = MontaJsonCadastro(receita);
                        var receitaIncluirResponse = PostIncluir(json, loginResponse);

                        // A null deserialized response is turned into an exception so that it is
                        // reported through the generic catch below.
                        if (receitaIncluirResponse == null)
                            throw new Exception("Não foi possível integrar a receita.");
                    }
                }
                catch (RegraDeNegocioException e)
                {
                    erro = SIGENHelper.TrataErro(e.Message, Origem.IntegrarReceita, false);
                }
                catch (System.Net.WebException e)
                {
                    // A WebException passes the exception object itself to TrataErro, while the
                    // other catches pass only the message. The returned text becomes the error
                    // that is recorded.
                    erro = SIGENHelper.TrataErro(e, Origem.IntegrarReceita, false);
                }
                catch (Exception e)
                {
                    erro = SIGENHelper.TrataErro(e.Message, Origem.IntegrarReceita, false);
                }
                finally
                {
                    // An error saying this receituário number was already informed is cleared, so
                    // resending an existing prescription counts as integrated.
                    if (erro.Contains("O receituário Nº") && erro.Contains("já foi informado. Código no sistema"))
                        erro = "";

                    // Because this runs in finally, every input prescription gets exactly one
                    // entry. Integrado is true only when erro ended up empty.
                    // IntegradoCancelamento reflects the path attempted, even if that attempt
                    // failed.
                    listaRetorno.Add(new ReceitaRetorno()
                    {
                        CodReceitaAgronomica = receita.CodReceitaAgronomica,
                        Integrado = erro == "" ? true : false,
                        IntegradoCancelamento = cancelar,
                        Motivo = erro,
                    });
                }
            }

            return listaRetorno;
        }

        private string MontaJsonCadastro(Integracoes.Agrotoxicos.Entidades.Receita receita)
        {
            // The species code comes from the first diagnostic's culture and is null when there
            // are no diagnostics.
            var model = new ReceitaIncluir()
            {
                nrReceituario = receita.NumeroReceita,
                nrArtTrt = receita.NumeroARTTRT,
                dtEmissao = receita.DataEmissao,
                nrDocumentoProdutor = receita.CPFCNPJCliente,
                nmProdutor = receita.NomeCliente,
                nmPropriedade = receita.LocalAplicacao,
                cdMunicipioIbge = receita.CodigoIBGEMunicipioTecnico,
                cdNomeComumEspecieVegetal = receita.Diagnosticos.Select(x => x.CodigoIntegracaoCultura).FirstOrDefault(),
                endereco = new Endereco
                {
                    cdLocalidade = receita.CodigoIntegracaoLocalAplicacao,
                    nrCepLogradouro = receita.CepLocalAplicacao
                },
            };


            // Rows are grouped by prescription and product. Quantidade and AreaTratar are summed,
            // and every other field is taken from the group's first row. For example, two rows for
            // product 10 with quantities 2 and 3 and areas 5 and 4 become one entry with 5 and 9,
            // using the first row's Dosagem.
            var groupDiagnosticos = receita.Diagnosticos.GroupBy(diag => new { diag.CodReceitaAgronomica, diag.CodigoIntegracaoProduto }).Select(
                groupResult => new Integracoes.Agrotoxicos.Entidades.ReceitaDiagnosticos()
                {
                    CodReceitaAgronomica = groupResult.Key.CodReceitaAgronomica,
                    CodigoIntegracaoProduto = groupResult.Key.CodigoIntegracaoProduto,
                    CodigoIntegracaoDiagnostico = groupResult.Select(x => x.CodigoIntegracaoDiagnostico).FirstOrDefault(),
                    CodigoIntegracaoUnidadeEmbalagem = groupResult.Select(x => x.CodigoIntegracaoUnidadeEmbalagem).FirstOrDefault(),
                    CodigoIntegracaoUnidadeAreaTratar = groupResult.Select(x => x.CodigoIntegracaoUnidadeAreaTratar).FirstOrDefault(),
                    CodigoIntegracaoUnidadeDosagem = groupResult.Select(x => x.CodigoIntegracaoUnidadeDosagem).FirstOrDefault(),
                    Quantidade = groupResult.Sum(x => x.Quantidade),
                    AreaTratar = groupResult.Sum(x => x.AreaTratar),
                    Dosagem = groupResult.Select(x => x.Dosagem).FirstOrDefault(),
                    IntervaloSeguranca = groupResult.Select(x => x.IntervaloSeguranca).FirstOrDefault(),
                    Diagnostico = groupResult.Select(x => x.Diagnostico).FirstOrDefault(),
                    EpocaAplicacao = groupResult.Select(x => x.EpocaAplicacao).FirstOrDefault(),
                    Precaucao = groupResult.Select(x => x.Precaucao).FirstOrDefault(),
                    Orientacao = groupResult.Select(x => x.Orientacao).FirstOrDefault(),
                    ModoAplicacao = groupResult.Select(x => x.ModoAplicacao).FirstOrDefault(),
                    NaoConverterQuantidadeEmbalagem = groupResult.Select(x => x.NaoConverterQuantidadeEmbalagem).FirstOrDefault(),
                    ConversorUnidadeVolumeEmbalagem = groupResult.Select(x => x.ConversorUnidadeVolumeEmbalagem).FirstOrDefault(),
                    VolumeEmbalagem = groupResult.Select(x => x.VolumeEmbalagem).FirstOrDefault(),
                }
            ).ToList();


            // Each merged product becomes one Listadiagnostico, so the request carries one entry
            // per distinct product.
            foreach (var diagSIGEN in groupDiagnosticos)
            {
                Listadiagnostico listaDiagnosticosAgroFox = new Listadiagnostico()
                {
                    cdAgrotoxico = diagSIGEN.CodigoIntegracaoProduto,
                    cdPraga = diagSIGEN.CodigoIntegracaoDiagnostico,
                    cdUnidadeMedidaAdquirida = Evvavex.Util.ConversorHelper.Int(diagSIGEN.CodigoIntegracaoUnidadeEmbalagem),
                    cdUnidadeMedidaArea = Evvavex.Util.ConversorHelper.Int(diagSIGEN.CodigoIntegracaoUnidadeAreaTratar),
                    cdUnidadeMedidaDosagem = Evvavex.Util.ConversorHelper.Int(diagSIGEN.CodigoIntegracaoUnidadeDosagem),
                    qtAdquirida = diagSIGEN.Quantidade,
                    qtArea = diagSIGEN.AreaTratar,
                    qtDosagem = diagSIGEN.Dosagem,
                    nrIntervalo = Evvavex.Util.ConversorHelper.Int(diagSIGEN.IntervaloSeguranca).ToString(),
                    dsDiagnostico = diagSIGEN.Diagnostico,
                    dsModalidadeEpoca = diagSIGEN.EpocaAplicacao,
                    dsPrecaucao = diagSIGEN.Precaucao == "" ? "Nada Consta" : diagSIGEN.Precaucao,
                    dsOrientacao = diagSIGEN.Orientacao,
                    dsEPI = diagSIGEN.ModoAplicacao,
                };

                // This relies on ReceitaIncluir's constructor having created listaDiagnosticos.
                model.listaDiagnosticos.Add(listaDiagnosticosAgroFox);
            }


            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(model);

            return json;
        }

        private string MontaJsonCancelamento(Integracoes.Agrotoxicos.Entidades.Receita receita)
        {
            var model = new ReceitaCancelar()
            {
                nrReceituario = receita.NumeroReceita
            };

            return Evvavex.Serialization.Json.JsonHelper.SerializeObject(model);
        }

        private ReceitaIncluirResponse PostIncluir(string json, LoginResponse loginResponse)
        {
            string url = $"/Receituario/Incluir";

            // Both POST methods authenticate with the same header derived from the shared login
            // response.
            ParameterHeader parameterHeader = SIGENHelper.RetornaParameterHeader(loginResponse);

            // Cookies are disabled and the session is carried only by the header, with a timeout
            // of 120 set on the client.
            var response = new Comunicacao(_configuracoesSIGEN.UrlBase, url).asUseCookies(false).asParameterHeader(parameterHeader).asTimeOut(120).PostJsonAsync(json);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<ReceitaIncluirResponse>(response);
        }

        private void PostCancelar(string json, LoginResponse loginResponse)
        {
            string url = $"/Receituario/Cancelar";

            ParameterHeader parameterHeader = SIGENHelper.RetornaParameterHeader(loginResponse);

            // The response is not read, so a cancellation counts as successful whenever this call
            // doesn't throw.
            var response = new Comunicacao(_configuracoesSIGEN.UrlBase, url).asUseCookies(false).asParameterHeader(parameterHeader).asTimeOut(120).PostJsonAsync(json);
        }

    }
}
