/*
 * Registers and deletes invoices (faturamento) in Mercos. An invoice can cover several orders, so
 * Cadastrar posts one faturamento per order. It keeps the returned ids as a comma-separated string
 * in CodNotasIntegracao. Deletar later walks that same string and marks each id excluded with a
 * PUT. Integrar picks the action from that string and the Excluir flag, and errors come back as
 * exceptions carrying only the message.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using Model = Jalritor.Integracoes.ECommerces.Mercos.Model;

namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class Nota
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        public Nota(ECommerceConfiguracao eCommerceConfiguracao, List<ParameterHeader> parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        public Entidades.Nota Integrar(Entidades.Nota nota)
        {
            try
            {
                // Only the first id in the list decides whether the invoice was already sent. If
                // that id converts to 0 and Excluir is off, the invoice is registered. If Excluir
                // is on, it is deleted. An invoice already sent without Excluir is left alone.
                if (ConversorHelper.Int(nota.CodNotasIntegracao?.Split(',')[0]) == 0 && !nota.Excluir)
                    Cadastrar(nota);
                else if (nota.Excluir)
                    Deletar(nota);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
            return nota;
        }

        private void Cadastrar(Entidades.Nota nota)
        {
            try
            {
                List<string> listaCodNotaIntegracao = new List<string>();
                // Each order gets its own faturamento with that order's Valor. For example, orders
                // returning ids 10 and 11 leave CodNotasIntegracao as "10,11".
                foreach (var notaPedido in nota.Pedidos)
                {
                    var json = MontaJsonNota(nota, notaPedido.CodPedidosEcommerce, notaPedido.Valor);
                    var result = Post(json);
                    listaCodNotaIntegracao.Add(result);
                    // Updated after every post, so the ids already created stay on the invoice
                    // even if a later order fails.
                    nota.CodNotasIntegracao = string.Join(",", listaCodNotaIntegracao);
                }

                nota.CodNotasIntegracao = string.Join(",", listaCodNotaIntegracao);
            }
            catch (System.Net.WebException ex)
            {
                MercosHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        private void Deletar(Entidades.Nota nota)
        {
            try
            {
                // Deletion is a PUT of excluido = true. Null fields are ignored, so the body
                // carries only that flag, and the same body serves every id.
                var json = MontaJsonNotaExcluir();
                var codNotaIntegracao = nota.CodNotasIntegracao.Split(',');
                foreach (var notaIntegracao in codNotaIntegracao)
                {
                    Put(notaIntegracao, json);
                }
                nota.CodNotasIntegracao = string.Empty;
                // On success the ids are cleared and MensagemErro is set to the EXCLUIR marker.
                nota.MensagemErro = "EXCLUIR";
            }
            catch (System.Net.WebException ex)
            {
                MercosHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                //Tratamento para nota não existente na empresa que está sendo integrada
                try
                {
                    var erro = JsonHelper.DeserializeObject<Model.Erro>(ex.Message);
                    // When Mercos says the invoice doesn't exist, it counts as already deleted and
                    // gets the same EXCLUIR marker. Any other error, or an erros that can't be
                    // read, goes through TratarErro.
                    if (erro != null && erro.erros.ToString().Contains("O faturamento informado não existe"))
                    {
                        nota.MensagemErro = "EXCLUIR";
                        return;
                    }
                    MercosHelper.TratarErro(ex.Message);
                }
                catch
                {
                    MercosHelper.TratarErro(ex.Message);
                }
            }
        }

        private string MontaJsonNota(Entidades.Nota nota, string codPedidoEcommerce, decimal valorFaturadoPedido)
        {
            var requestNota = new Model.NotaRequest
            {
                numero_nf = nota.Numero.ToString(),
                valor_faturado = valorFaturadoPedido,
                data_faturamento = nota.DataEmissao.ToString("yyyy-MM-dd"),
                pedido_id = ConversorHelper.Int(codPedidoEcommerce),
                excluido = false
            };
            return JsonHelper.SerializeObject(requestNota, NullValueHandling.Ignore);
        }
                
        private string MontaJsonNotaExcluir()
        {
            var requestNota = new Model.NotaRequest { excluido = true };
            return JsonHelper.SerializeObject(requestNota, NullValueHandling.Ignore);
        }
                
        private string Post(string json)
        {
            return MercosHelper.Post(_eCommerceConfiguracao.WebService, "api/v1/faturamento", _parameterHeader, json);
        }
        
        private void Put(string id, string json)
        {
            MercosHelper.Put(_eCommerceConfiguracao.WebService,$"api/v1/faturamento/{id}", _parameterHeader, json);
        }
    }
}
