/*
 * Creates or updates a customer on PulsarPay, and checks that a customer already known there
 * matches the local record. Integrar validates the required fields for an individual or a company
 * and builds a Clientes message. It sends it with PUT when Edit is set and with POST otherwise,
 * storing the new customer id on a create. Token errors cause one retry after Login, and a
 * duplicate-document error is resolved by looking the customer up by document.
 * VerificarDadosDivergentes queries PulsarPay by id or by document and throws on any mismatch of
 * document, name, birth date or trade name.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using Jalritor.Util.API;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class IntegrarCliente
    {
        private Configuracao configuracao;
        internal IntegrarCliente(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        internal void Integrar(Jalritor.Integracoes.IntermediadorPagamento.Entidades.Cliente clienteBoleto)
        {
            try
            {
                if (string.IsNullOrEmpty(clienteBoleto.Nome)) throw new Exception("Nome do cliente não informado");
                // Individuals need a CPF and a birth date; every other TipoPessoa value is treated
                // as a company and needs a CNPJ.
                if (clienteBoleto.TipoPessoa == TipoDePessoa.Fisica)
                {
                    if (string.IsNullOrEmpty(clienteBoleto.CPF)) throw new Exception("CPF do cliente não informado");
                    if (clienteBoleto.DataNascimento == DateTime.MinValue || clienteBoleto.DataNascimento == Convert.ToDateTime("01/01/1900")) throw new Exception("Data de nascimento do cliente não informada");
                }
                else
                {
                    if (string.IsNullOrEmpty(clienteBoleto.CNPJ)) throw new Exception("CNPJ do cliente não informado");
                }
                if (string.IsNullOrEmpty(clienteBoleto.CEP)) throw new Exception("CEP do cliente não informado");
                if (string.IsNullOrEmpty(clienteBoleto.Bairro)) throw new Exception("Bairro do cliente não informado");
                if (string.IsNullOrEmpty(clienteBoleto.Endereco)) throw new Exception("Endereço do cliente não informado");
                if (string.IsNullOrEmpty(clienteBoleto.CodigoIBGE.ToString())) throw new Exception("Código do IBGE não informado");
                // An update needs the PulsarPay id, because it is sent as cliente_id.
                if (clienteBoleto.Edit && clienteBoleto.CodigoClientePulsarPay == 0) throw new Exception("Código do Cliente PulsarPay não informado");

                string cpfcnpj = string.Empty;
                string dtnasc = string.Empty;

                if (clienteBoleto.TipoPessoa == TipoDePessoa.Fisica)
                    cpfcnpj = clienteBoleto.CPF;
                else
                    cpfcnpj = clienteBoleto.CNPJ;

                // Companies send an empty data_nascimento.
                if (clienteBoleto.TipoPessoa == TipoDePessoa.Fisica)
                    dtnasc = clienteBoleto.DataNascimento.ToString("yyyy-MM-dd");

                Clientes MsgEntrada = new Clientes();
                // For companies the name is also sent as nome_fantasia. A 10-character Telefone
                // goes to telefone and an 11-character one to celular; for example "11987654321"
                // fills celular only. Any other length sends both empty.
                MsgEntrada.cliente = new Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.Cliente()
                {
                    nome = clienteBoleto.Nome,
                    nome_fantasia = clienteBoleto.TipoPessoa == TipoDePessoa.Juridica ? clienteBoleto.Nome : null,
                    documento = cpfcnpj,
                    data_nascimento = dtnasc,
                    email = clienteBoleto.Email,
                    telefone = clienteBoleto.Telefone.Length == 10 ? clienteBoleto.Telefone : "",
                    celular = clienteBoleto.Telefone.Length == 11 ? clienteBoleto.Telefone : ""
                };
                // An EnderecoNumero of 0 is sent as "S/N".
                MsgEntrada.endereco = new Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.Endereco()
                {
                    cep = clienteBoleto.CEP,
                    bairro = clienteBoleto.Bairro,
                    endereco = clienteBoleto.Endereco,
                    nro = clienteBoleto.EnderecoNumero == 0 ? "S/N" : clienteBoleto.EnderecoNumero.ToString(),
                    complemento = clienteBoleto.EnderecoComplemento
                };
                MsgEntrada.ibge_code = clienteBoleto.CodigoIBGE.ToString();
                if (clienteBoleto.Edit) MsgEntrada.cliente_id = clienteBoleto.CodigoClientePulsarPay;

                // The token is fetched up front only when none is stored yet; the Login
                // constructor throws if the access data is missing.
                if (String.IsNullOrEmpty(configuracao.TokenAPI)) new Login(configuracao).SolicitarTokenAcesso();

                String MsgEntradaJSON = JsonHelper.SerializeObject(MsgEntrada);

                ParameterHeader PH = new ParameterHeader();

                Comunicacao com = new Comunicacao(configuracao.BaseURL, "cliente", "");

                bool sucesso = false;
                int tentativas = 0;

                do
                {
                    tentativas++;

                    // The authorization header is refilled on each attempt, so a token refreshed
                    // in the first attempt is used by the second.
                    PH.Name = "Authorization";
                    PH.Value = "Bearer " + configuracao.TokenAPI;
                    com = com.asParameterHeader(PH);
                    String Msg = String.Empty;

                    try
                    {
                        if (clienteBoleto.Edit)
                            Msg = com.PutJsonAsync(MsgEntradaJSON, null);
                        else
                            Msg = com.PostJsonAsync(MsgEntradaJSON, null);

                        ClientesCadastroResponse MsgCliente = JsonHelper.DeserializeObject<ClientesCadastroResponse>(Msg);

                        sucesso = true;

                        // Only a create stores the returned codigo; an update keeps the id it
                        // already has.
                        if (!clienteBoleto.Edit) clienteBoleto.CodigoClientePulsarPay = MsgCliente.codigo;

                    }
                    catch (Exception ex)
                    {

                        try
                        {
                            Error json = new Error();
                            try
                            {
                                // If the error body is not JSON, the rethrow goes to the catch
                                // below with the original message.
                                json = JsonHelper.DeserializeObject<Error>(ex.Message);
                            }
                            catch (Exception)
                            {
                                throw new Exception(ex.Message);
                            }

                            // The error body carries either an "error" field, used for token
                            // problems, or a "mensagem" field.
                            if (json.error != null)
                            {
                                // Only on the first attempt does a token error refresh the token
                                // and let the loop send again.
                                if (tentativas <= 1 && (json.error.ToLower().Contains("token expirado") || json.error.ToLower().Contains("token não fornecido") || json.error.ToLower().Contains("token_not_provided") || json.error.ToLower().Contains("token_expired")))
                                    new Login(configuracao).SolicitarTokenAcesso();
                                else
                                    throw new Exception(json.error);
                            }
                            else
                            {
                                // "Sem dados para atualizar" leaves the method normally, so an
                                // update that changes nothing is not an error.
                                if (json.mensagem.Contains("Sem dados para atualizar")) return;
                                throw new Exception(json.mensagem);
                            }
                        }
                        catch (Exception)
                        {


                            string erro = ex.Message;
                            // The check looks at the request's original exception message. The
                            // duplicate-document reply is resolved by adopting the id of the
                            // existing customer with that document.
                            if (erro.Contains("possui um cliente cadastrado com esse documento!"))
                            {
                                var param = new Dictionary<string, object>();
                                param.Add("filtrar_documento", MsgEntrada.cliente.documento);

                                ClienteConsultaResponse consultarCliente = new ConsultarCliente(configuracao).Consultar(param);
                                if (consultarCliente != null)
                                {
                                    // If the lookup returns nothing, sucesso stays false. On the
                                    // first attempt the request is sent again; on the second the
                                    // loop ends without an exception and the id is unchanged.
                                    if (consultarCliente.data.Count > 0)
                                    {
                                        sucesso = true;
                                        clienteBoleto.CodigoClientePulsarPay = consultarCliente.data[0].id;
                                    }

                                }

                            }
                            else
                            {
                                // Brackets, braces and the "error" key are stripped, and "],"
                                // becomes a line break, before the message is thrown.
                                erro = $"Erro: {erro.Replace("{\"error\":", "").Replace("],", "\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Trim()}";
                                throw new Exception(erro);
                            }




                        }
                    }
                }
                while (!sucesso && tentativas <= 1);


            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
        /// <summary>
        /// Throws when the customer stored on PulsarPay differs from the local one, and returns
        /// quietly when there is nothing to compare.
        /// </summary>
        internal void VerificarDadosDivergentes(Jalritor.Integracoes.IntermediadorPagamento.Entidades.Cliente clienteBoleto)
        {
            string cpfcnpj = string.Empty;
            string nomeEmpresa = string.Empty;
            try
            {
                if (clienteBoleto.TipoPessoa == TipoDePessoa.Fisica)
                    cpfcnpj = clienteBoleto.CPF;
                else
                {
                    cpfcnpj = clienteBoleto.CNPJ;
                    nomeEmpresa = clienteBoleto.Nome;


                }

                // With no document and no PulsarPay id there is nothing to look up.
                if (String.IsNullOrEmpty(cpfcnpj) && clienteBoleto.CodigoClientePulsarPay == 0)
                    return;

                if (String.IsNullOrEmpty(configuracao.TokenAPI)) new Login(configuracao).SolicitarTokenAcesso();

                var param = new Dictionary<string, object>();
                // A known PulsarPay id takes precedence over the document as the lookup key.
                if(clienteBoleto.CodigoClientePulsarPay > 0)
                    param.Add("filtrar_id", clienteBoleto.CodigoClientePulsarPay);
                else
                    param.Add("filtrar_documento", cpfcnpj);

                ClienteConsultaResponse consultarCliente = new ConsultarCliente(configuracao).Consultar(param);
                // A missing result is an error only when the id is known. With only a document it
                // means the customer is not registered yet, and GerarBoleto then integrates it.
                if (consultarCliente == null)
                {
                    if (clienteBoleto.CodigoClientePulsarPay > 0)
                        throw new Exception("Não foi possível consultar os dados do cliente na PulsarPay");
                    return;
                }
                if (consultarCliente.data.Count == 0)
                {
                    if (clienteBoleto.CodigoClientePulsarPay > 0)
                        throw new Exception("Não foi possível consultar os dados do cliente na PulsarPay");
                    return;
                }

                // The document comparison is exact, so formatting differences between the local
                // and remote values count as divergences.
                if (consultarCliente.data[0].documento != cpfcnpj)
                {
                    throw new Exception("CPF/CNPJ do cliente diverge do cadastrado na PulsarPay. Verifique!");
                }
                if (consultarCliente.data[0].nome != clienteBoleto.Nome)
                {
                    throw new Exception("Nome do cliente diverge do cadastrado na PulsarPay. Verifique!");
                }
                if (clienteBoleto.TipoPessoa == TipoDePessoa.Fisica)
                {
                    // The stored birth date is converted with ConversorHelper.Date and compared
                    // with the local DataNascimento.
                    if (ConversorHelper.Date(consultarCliente.data[0].data_nascimento) != clienteBoleto.DataNascimento)
                    {
                        throw new Exception("Data de nascimento do cliente diverge da cadastrada na PulsarPay. Verifique!");
                    }
                }
                else
                {
                    // For companies the remote nome_fantasia must equal the local Nome, because
                    // Integrar sends Nome as nome_fantasia.
                    if (consultarCliente.data[0].nome_fantasia.ToString() != nomeEmpresa)
                    {
                        throw new Exception("Nome do cliente diverge do cadastrado na PulsarPay. Verifique!");
                    }
                }


            }
            catch (Exception ex)
            {
                // The exception is rewrapped with the same message, and the original is kept as
                // the inner exception.
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
