/*
 * Sends a batch of notes to the Giver order API in one request. Adicionar converts the notes to a
 * JSON array of Model.Order and posts it with the token headers. Only when the post returns
 * without an exception is every note marked as integrated. Failures go to GiverHelper, which
 * rethrows them with the API's error text.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Giver.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

// Com base nessa documentação:
// https://giveroiv2store.docs.apiary.io/#reference/pedidos

namespace Jalritor.Integracoes.Giver.Metodos
{
    internal class Vendas
    {
        Entidades.Configuracao _configuracao;

        public Vendas(Entidades.Configuracao configuracao)
        {
            _configuracao = configuracao;
        }

        /// <summary>
        /// A WebException goes to the overload that reads the response body. Any other exception,
        /// including one raised while building the JSON, goes to the string overload with its
        /// message.
        /// </summary>
        public void Adicionar(List<Nota> notas)
        {
            try
            {
                string json = MontaJsonVenda(notas);

                PostCreateMultiple(json);

                // Runs only after PostCreateMultiple returns, so a failed post leaves
                // IntegradaGiver unchanged for every note.
                notas.ForEach(x => x.IntegradaGiver = true);
            }
            catch (System.Net.WebException webException)
            {
                GiverHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                GiverHelper.TratarErro(ex.Message);
            }
        }

        private string MontaJsonVenda(List<Nota> notas)
        {
            // The order identifier is NFeID, or when it is blank, NumeroNota-Serie- followed by
            // the emission date as yyyyMMdd; for example, note 123 of series 1 gives 123-1- and
            // then the date digits. A devolution sends its value as product_return with
            // total_amount 0. Final consumers get the fixed cpf and identifier 11111111111 instead
            // of their document. The mobile field falls back to the commercial phone only when the
            // mobile digits are an empty string. Each item's Cod serves as both its identifier and
            // its sku.
            List<Model.Order> modelNota = notas.Select(nt => new Model.Order()
            {
                identifier = (!string.IsNullOrWhiteSpace(nt.NFeID) ? nt.NFeID : nt.NumeroNota + "-" + nt.Serie + "-" + nt.DataEmissao.ToString("yyyyMMdd")),
                store_id = nt.EmpresaCPFCNPJ,
                order_id = nt.NumeroNota.ToString(),
                order_date = nt.DataEmissao.ToString("yyyy-MM-ddTHH:mm:ss.000Z"),
                status_id = (nt.Situacao.Equals("N") ? 25 : 23),
                total_amount = (nt.Devolucao ? 0 : nt.ValorContabilIntegracao),
                product_return = (nt.Devolucao ? nt.ValorContabilIntegracao : 0),
                total_debit = 0,
                total_exclusion = 0,
                payments = RetornaFormasPagamentos(nt),
                customer = new Model.Customer()
                {
                    store_id = nt.EmpresaCPFCNPJ,
                    original_id = nt.Cliente.Cod.ToString(),
                    name = nt.Cliente.Descricao,
                    nickname = nt.Cliente.Descricao,
                    registered_at = nt.Cliente.DataCadastroIntegracao,
                    birthday = nt.Cliente.DataNascimentoIntegracao,
                    cpf = nt.Cliente.ConsumidorFinal ? "11111111111" : nt.Cliente.CPFCNPJ,
                    identifier = nt.Cliente.ConsumidorFinal ? "11111111111" : nt.Cliente.CPFCNPJ,
                    email = nt.Cliente.Email,
                    gender = nt.Cliente.Sexo,
                    city = nt.Cliente.EnderecoCidade,
                    mobile = nt.Cliente.TelefoneCelular != "" ? nt.Cliente.TelefoneCelular : nt.Cliente.TelefoneComercial,
                    phone = nt.Cliente.TelefoneComercial,
                    street = nt.Cliente.Endereco,
                    number = nt.Cliente.EnderecoNumero,
                    neighborhood = nt.Cliente.EnderecoBairro,
                    uf = nt.Cliente.EnderecoEstado,
                    complement = nt.Cliente.EnderecoComplemento,
                    zipcode = nt.Cliente.EnderecoCEP
                },
                employee = new Model.Employee()
                {
                    original_id = nt.Vendedor.Cod.ToString(),
                    store_id = nt.EmpresaCPFCNPJ,
                    is_active = (nt.Vendedor.Ativo ? 1 : 0),
                    name = nt.Vendedor.Descricao
                },
                items = nt.Itens.Select(it => new Model.Item()
                {
                    identifier = it.Cod.ToString(),
                    sku = it.Cod.ToString(),
                    brandname = it.Marca,
                    category1 = it.Grupo,
                    created_at = it.DataCadastroIntegracao,
                    name = it.Descricao,
                    price = it.PrecoTabelaIntegracao,
                    price_paid = it.ValorUnitarioIntegracao,
                    quantity = it.QuantidadeIntegracao,
                    supplierreference = it.Referencia,
                    unit = it.Unidade,
                    updated_at = it.DataUltimaAlteracaoIntegracao
                }).ToList()
            }).ToList();

            // Null properties are left out of the JSON, so model fields never set here, such as
            // size or color, are not sent.
            return JsonHelper.SerializeObject(modelNota, Newtonsoft.Json.NullValueHandling.Ignore);
        }

        /// <summary>
        /// With no payment forms, sends a single payment with code 1 covering the whole note value,
        /// so each order carries at least one payment.
        /// </summary>
        private List<Model.Payment> RetornaFormasPagamentos(Nota nota)
        {
            List<Model.Payment> listaPagamentos = null;

            if (nota.FormasPagamentos.Count > 0)
                listaPagamentos = nota.FormasPagamentos.Select(pg => new Model.Payment()
                {
                    code = pg.Tipo.ToString(),
                    name = pg.Descricao,
                    value = pg.ValorIntegracao
                }).ToList();
            else
                listaPagamentos = new List<Model.Payment>() { new Model.Payment()
                {
                    code = "1",
                    name = "Dinheiro",
                    value = nota.ValorContabilIntegracao
                }
                };

            return listaPagamentos;
        }

        /// <summary>
        /// Adds the Bearer prefix only when the trimmed AccessToken does not already start with it,
        /// and adds the CPF and OAuth headers only when those tokens are not blank.
        /// </summary>
        private void PostCreateMultiple(string json)
        {
            var parameterHeaders = new List<ParameterHeader>();
            string token = _configuracao.AccessToken.Trim();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = token.StartsWith("Bearer") ? token : "Bearer " + token });
            if (!string.IsNullOrWhiteSpace(_configuracao.CPFToken))
                parameterHeaders.Add(new ParameterHeader { Name = "X-Authorization-CPF", Value = _configuracao.CPFToken.Trim() });
            if (!string.IsNullOrWhiteSpace(_configuracao.OAuthToken))
                parameterHeaders.Add(new ParameterHeader { Name = "X-Authorization-OAUTH-TOKEN", Value = _configuracao.OAuthToken.Trim() });

            // The response text is stored in result but never inspected, so success is judged only
            // by the call returning without an exception.
            string result = new Comunicacao(@"https://ws.giver.com.br/api/v1", "/orders/create-multiple", "")                
                .asParameterHeader(parameterHeaders)
                .PostJsonAsync(json, null);
        }
    }
}
