/*
 * Issues one DARE through the São Paulo DARE API and writes the outcome onto the given
 * GuiaRecolhimento. EnviarDARE requires ApiKeyDARE and sends it as the api-key header to the base
 * address picked by URL.PegarUrlDARE. It builds the JSON body with PupularDadosDARE and reads the
 * reply into the same DARE model. When erro.estaOk is true, the barcodes, control number, PDF and
 * amounts are copied and the guide is marked processed. Otherwise the guide is marked pending,
 * with the reply messages as Motivo.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.GuiaRecolhimento.DARE.Model;
using Jalritor.Integracoes.GuiaRecolhimento.Entidades;
using System;
using System.Collections.Generic;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Util;
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;

namespace Jalritor.Integracoes.GuiaRecolhimento.DARE
{
    public class Envio
    {
        public Entidades.Configuracao configuracao { get; private set; }

        public Envio(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public void EnviarDARE(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            try
            {
                // This check runs before any request, so a missing key fails without network
                // traffic.
                if (String.IsNullOrWhiteSpace(configuracao.ApiKeyDARE))
                {
                    throw new Exception("Para emitir a DARE para o estado de São Paulo, é necessário informar o token 'API Key DARE' no cadastro da empresa.");
                }


                List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
                ParameterHeader autenticacao = new ParameterHeader();
                autenticacao.Name = "api-key";
                autenticacao.Value = configuracao.ApiKeyDARE;
                parameterHeaders.Add(autenticacao);

                // The endpoint is the environment's base address with the path
                // /dare-unitario/emitir.
                Comunicacao comunicacao = new Comunicacao(URL.PegarUrlDARE(configuracao.AmbienteDARE), "/dare-unitario/emitir", "");
                comunicacao.asParameterHeader(parameterHeaders);

                // Throws for an unmapped Receita before anything is posted.
                Model.DARE dare = PupularDadosDARE(guiaRecolhimento);

                string json = JsonHelper.SerializeObject(dare);
                string retorno = comunicacao.PostJsonAsync(json, null);
                // The reply is parsed into the same DARE class used for the request.
                Model.DARE dareTemp = JsonHelper.DeserializeObject<Model.DARE>(retorno);
                // If the reply has no erro object, this access throws, and the catch below rewraps
                // it.
                if (dareTemp.erro.estaOk)
                {
                    // codigoBarra44 goes to CodigoBarras and codigoBarra48 goes to LinhaDigitavel.
                    guiaRecolhimento.CodigoBarras = dareTemp.codigoBarra44;
                    guiaRecolhimento.LinhaDigitavel = dareTemp.codigoBarra48;
                    guiaRecolhimento.Numero = dareTemp.numeroControleDarePrincipal;
                    // The same control number fills both Numero and NossoNumero.
                    guiaRecolhimento.NossoNumero = dareTemp.numeroControleDarePrincipal;
                    guiaRecolhimento.PDFGuia = dareTemp.documentoImpressao;
                    guiaRecolhimento.Situacao = SituacaoGNRE.ProcessadaComSucesso;
                    guiaRecolhimento.ValorPrincipal = dareTemp.valor;
                    guiaRecolhimento.ValorJuro = dareTemp.valorJuros;
                    guiaRecolhimento.ValorMulta = dareTemp.valorMulta;
                    // This replaces the ValorTotal that PupularDadosDARE sent as valor with the
                    // service's total.
                    guiaRecolhimento.ValorTotal = dareTemp.valorTotal;
                }
                else
                {
                    // A rejection does not throw: the guide is marked pending and Motivo is
                    // rebuilt from an empty string.
                    guiaRecolhimento.Situacao = SituacaoGNRE.PendenciaProcessamento;
                    guiaRecolhimento.Motivo = string.Empty;
                    foreach (string item in dareTemp.erro.mensagens)
                    {
                        // Each message is followed by one space, so ["A", "B"] gives "A B ".
                        guiaRecolhimento.Motivo = guiaRecolhimento.Motivo + item + " ";
                    }
                }
            }
            catch (Exception ex)
            {
                // Keeps the original message and passes the original exception as InnerException.
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Maps the guide onto a request DARE. Only the eight Receita codes in the switch are
        /// accepted.
        /// </summary>
        private Model.DARE PupularDadosDARE(Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            Model.DARE dare = new Model.DARE();

            Model.Receita receita = new Model.Receita();
            dare.receita = receita;
            receita.escopoUso = 0;
            // This stays false unless the last mapped case turns it on.
            dare.possuiLinha06DARE = false;

            // The Receita is compared after SomenteNumeros; for example, "100099" selects codigo
            // 247-1 with service 24701.
            switch (guiaRecolhimento.Receita.SomenteNumeros())
            {
                case "100080":
                    receita.codigo = "100-4";
                    receita.nome = "ICMS - Recolhimento antecipado(10001)";
                    receita.codigoServicoDARE = 10001;
                    // ICMS em favor da UF - Operação de subempreitada de construção civil
                    break;
                case "100129":
                    receita.codigo = "103-0";
                    receita.nome = " FECOEP - DIFAL(outra UF) - RPA - Contribuinte sem cadastro em SP(1030)";
                    receita.codigoServicoDARE = 1030;
                    // DIFAL - Campanha para redução dos acidentes do trabalho e desenvolvimento regional.- RPA - Contribuinte sem inscrição no CE/SP - Operações alcançadas pelo DL 1398.
                    break;
                case "100137":
                    receita.codigo = "104-1";
                    receita.nome = "FECOEP - Substituição Tributária - RPA (1041)";
                    receita.codigoServicoDARE = 1041;
                    //Campanha para redução dos acidentes do trabalho e desenvolvimento regional – Substituição tributária – RPA – Contribuinte sem inscrição – Operações alcançadas pelo DL 1398.
                    break;
                case "100030":
                    receita.codigo = "111-9";
                    receita.nome = "ICMS- Transporte -outra UF (11101)";
                    receita.codigoServicoDARE = 11101;
                    break;
                case "100013":
                    receita.codigo = "113-2";
                    receita.nome = "ICMS - Comunicação -outra UF (11301)";
                    receita.codigoServicoDARE = 11301;
                    break;
                case "100021":
                    receita.codigo = "116-8";
                    receita.nome = "ICMS - Energia elétrica - outra UF(11601)";
                    receita.codigoServicoDARE = 11601;
                    break;
                case "100048":
                    receita.codigo = "246-0";
                    receita.nome = "ICMS – Substituição tributária por apuração -contribuinte de outra UF (24601)";
                    receita.codigoServicoDARE = 24601;
                    break;
                case "100099":
                    receita.codigo = "247-1";
                    receita.nome = "ICMS – Substituição tributária por operação - contribuinte de outra UF (24701)";
                    receita.codigoServicoDARE = 24701;
                    dare.possuiLinha06DARE = true;
                    dare.linha06 = guiaRecolhimento.NumeroNota.ToString();
                    break;
                default:
                    // Any other code throws, naming the received Receita and the accepted ones.
                    throw new Exception($"Receita do DARE {guiaRecolhimento.Receita} não mapeado. Receitas da GNRE mapeadas: 100080, 100129, 100137, 100030, 100013, 100021, 100048 e 100099 ");
            }
            // The reference is a two-digit month, a slash and a four-digit year, taken from
            // DataReferencia.
            dare.referencia = guiaRecolhimento.DataReferencia.ToString("MM/yyyy");
            dare.dataVencimento = DateTime.Today.AddDays(1);
            // The due date sent is the guide's own DataVencimento.
            dare.dataVencimento = guiaRecolhimento.DataVencimento;
            // valor takes ValorTotal, not ValorPrincipal.
            dare.valor = guiaRecolhimento.ValorTotal;
            dare.cnpj = guiaRecolhimento.CnpjEmitente;
            dare.razaoSocial = guiaRecolhimento.RazaoSocialEmitenteConvenio;
            dare.endereco = guiaRecolhimento.EnderecoEmitente;
            dare.cidade = guiaRecolhimento.MunicipioEmitenteDescricao;
            dare.uf = guiaRecolhimento.UfEnderecoEmitente;
            // telefone is sent empty; TelefoneEmitente is not used.
            dare.telefone = string.Empty;
            // On success, EnviarDARE copies the reply's documentoImpressao into PDFGuia.
            dare.gerarPDF = true;
            dare.funcionalidadeOrigem = 0;
            dare.erro = new Erro();
            dare.erro.estaOk = true;

            return dare;
        }
    }
}
