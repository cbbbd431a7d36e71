/*
 * Sends prescriptions to SIDAGO. Each cancelled one goes out at once as a PUT built by
 * MontaJsonCancelamento. All others are serialized by MontaJsonCadastro, joined into one JSON
 * array and sent in a single POST by PostIncluir. EnviarReceitas merges both paths into one
 * ReceitaRetorno list: cancellation entries come first in input order, then rejected and then
 * accepted prescriptions in the order the reply lists them. Both requests use the base URL and
 * parameters from the ConfiguracoesSIDAGO given to the constructor, and their replies are
 * deserialized into the model classes at the end.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIDAGO.Receitas.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO.Receitas
{
    class IntegrarReceitas
    {
        /// <summary>
        /// Set once by the constructor; supplies UrlBase and the request parameters for both
        /// endpoints.
        /// </summary>
        private Entidades.ConfiguracoesSIDAGO _configuracoesSIDAGO;

        internal IntegrarReceitas(Entidades.ConfiguracoesSIDAGO configuracoesSIDAGO)
        {
            _configuracoesSIDAGO = configuracoesSIDAGO;
        }

        /// <summary>
        /// Builds the batch text while looping and posts it only after the loop, so cancellations
        /// are sent before any new prescription. Accepted and rejected entries are matched back by
        /// codigo_receita; a prescription absent from both reply lists gets no entry.
        /// </summary>
        internal List<ReceitaRetorno> EnviarReceitas(List<Integracoes.Agrotoxicos.Entidades.Receita> receitas)
        {
            List<ReceitaRetorno> listaRetorno = new List<ReceitaRetorno>();
            ReceitaRetorno receitaRetorno;
            StringBuilder lote = new StringBuilder();

            try
            {
                LoteRetornoReceita retornoReceita = new LoteRetornoReceita();
                foreach (Integracoes.Agrotoxicos.Entidades.Receita receita in receitas)
                {
                    // Cancelled prescriptions are never added to the batch; each costs its own
                    // request.
                    if (receita.Cancelada)
                    {
                        string json = MontaJsonCancelamento(receita);
                        RetornoReceitaCancelar _return = PutCancelar(json);
                        receitaRetorno = new ReceitaRetorno();
                        listaRetorno.Add(receitaRetorno);
                        receitaRetorno.CodReceitaAgronomica = receita.CodReceitaAgronomica;
                        // A reply saying the prescription is already cancelled also counts as a
                        // successful cancellation. Messages are only joined when result is false.
                        receitaRetorno.IntegradoCancelamento = _return.result || string.Join(" ", _return.messages).Contains("Receita já está cancelada");
                        // Integrado is set true and Motivo cleared whatever the cancellation reply
                        // says.
                        receitaRetorno.Integrado = true;
                        receitaRetorno.Motivo = string.Empty;
                        receitaRetorno.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SIDAGO;
                        receitaRetorno.NumeroReceita = receita.NumeroReceitaIntegracao;
                    }
                    else
                    {
                        // A comma goes before every object but the first; two prescriptions A and
                        // B give A,B, which PostIncluir wraps as [A,B].
                        if (lote != null && lote.Length > 0) lote.Append(",");
                        lote.Append(MontaJsonCadastro(receita));
                    }
                }

                // No batch request is made when every prescription was cancelled or the list was
                // empty; an empty input returns an empty list.
                if (lote != null && lote.Length > 0)
                {
                    retornoReceita = PostIncluir(lote);

                    // A non-null messages list in the batch reply aborts the whole call with its
                    // joined text, dropping the cancellation entries already gathered even though
                    // those requests were sent.
                    if(retornoReceita.messages != null)
                    {
                        throw new Exception(string.Join(" ", retornoReceita.messages));
                    }

                    // Rejected prescriptions are reported with Integrado false and a Motivo built
                    // from their own messages.
                    if (retornoReceita.receitas_invalidas != null)
                    {
                        foreach (ReceitasInvalida invalida in retornoReceita.receitas_invalidas)
                        {
                            receitaRetorno = new ReceitaRetorno();
                            listaRetorno.Add(receitaRetorno);
                            receitaRetorno.CodReceitaAgronomica = ConversorHelper.Int(invalida.codigo_receita);
                            receitaRetorno.Integrado = false;
                            receitaRetorno.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SIDAGO;
                            receitaRetorno.Motivo = SIDAGOHelper.TratarMotivos(invalida.messages);
                        }
                    }

                    // Accepted ones take the number assigned in nu_receita, which becomes
                    // NumeroReceita in the result.
                    if (retornoReceita.receitas_validas != null)
                    {
                        foreach (ReceitasValida valida in retornoReceita.receitas_validas)
                        {
                            receitaRetorno = new ReceitaRetorno();
                            listaRetorno.Add(receitaRetorno);
                            receitaRetorno.CodReceitaAgronomica = ConversorHelper.Int(valida.codigo_receita);
                            receitaRetorno.Integrado = true;
                            receitaRetorno.TipoIntegracao = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoIntegracao.SIDAGO;
                            receitaRetorno.NumeroReceita = valida.nu_receita;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure, including the messages thrown above, reaches the caller as a
                // plain Exception carrying only the message text.
                throw (new Exception(ex.Message));
            }

            return listaRetorno;
        }

        /// <summary>
        /// Maps one prescription to the batch item format: header fields, one item per diagnosis,
        /// and the linked notes when there are any.
        /// </summary>
        private string MontaJsonCadastro(Integracoes.Agrotoxicos.Entidades.Receita receita)
        {
            Model.Receita ReitaNova = new Model.Receita();
            ReitaNova.codigo_receita = ConversorHelper.String(receita.CodReceitaAgronomica);
            ReitaNova.nome_agronomo = receita.NomeTecnico;
            ReitaNova.cpf_agronomo = receita.CPFTecnico;
            ReitaNova.nome_produtor = receita.NomeCliente;
            ReitaNova.documento_produtor = receita.CPFCNPJCliente;
            ReitaNova.num_inscricao = receita.IELocalAplicacao;
            ReitaNova.nome_propriedade = receita.NomePropriedadeLocalAplicacao;
            ReitaNova.municipio = receita.IBGELocalAplicacao;
            // Needs at least one diagnosis; the culture code of the first diagnosis stands for the
            // whole prescription.
            ReitaNova.cod_cultura = receita.Diagnosticos.First().CodigoIntegracaoCultura;
            ReitaNova.cnpj_comerciante = receita.CNPJEmpresa;
            ReitaNova.nome_comerciante = receita.RazaoSocialEmpresa;
            ReitaNova.situacao = "E";
            ReitaNova.dt_emissao = FormatHelper.Data(receita.DataEmissao);
            List<Item> itens = new List<Item>();
            ReitaNova.itens = itens;

            foreach (Integracoes.Agrotoxicos.Entidades.ReceitaDiagnosticos diagnostico in receita.Diagnosticos)
            {
                Item item = new Item();
                itens.Add(item);
                item.produto = diagnostico.RegistroMAPA;
                item.praga = diagnostico.CodigoIntegracaoDiagnostico;
                item.tipo_aplicacao = diagnostico.ModoAplicacao;
                // Quantities go out with 4 passed as precision, unlike the 2 used for note product
                // quantities below.
                item.quantidade_adquirir = FormatHelper.ValorDecimalToString(diagnostico.Quantidade, 4);
                item.unidade_medida_adquirir = diagnostico.CodigoIntegracaoUnidadeEmbalagem;
                item.area_aplicacao = diagnostico.AreaTratar;
            }

            // NotasVinculadas must be non-null, since the Receita constructor only creates
            // Diagnosticos; with no linked notes the nota_fiscal field stays unset.
            if (receita.NotasVinculadas.Count() > 0)
            {
                ReitaNova.nota_fiscal = new List<NotaFiscal>();
                NotaFiscal notaFiscal;
                // Each linked note gets the same client fields and one product per item as
                // IntegrarNotas.MontarNota, but through this namespace's model, which has no
                // product code field.
                foreach (Integracoes.Agrotoxicos.Entidades.Nota nota in receita.NotasVinculadas)
                {
                    notaFiscal = new NotaFiscal();
                    ReitaNova.nota_fiscal.Add(notaFiscal);
                    notaFiscal.ds_chaveacesso = nota.ChaveAcesso;
                    notaFiscal.ds_razaosocial = nota.NomeCliente;
                    notaFiscal.ds_cpfcnpj = nota.CPFCNPJCliente;
                    notaFiscal.dt_emissao = FormatHelper.Data(nota.DataEmissao);
                    notaFiscal.ds_endereco = nota.EnderecoCliente;
                    notaFiscal.ds_bairro = nota.BairroCliente;
                    notaFiscal.ds_municipio = nota.NomeCidadeCliente;
                    notaFiscal.ds_uf = nota.UfCliente;

                    Model.Produto produto;
                    notaFiscal.produtos = new List<Model.Produto>();
                    foreach (Integracoes.Agrotoxicos.Entidades.NotaItem item in nota.NotaItens)
                    {
                        produto = new Model.Produto();
                        notaFiscal.produtos.Add(produto);

                        produto.ds_produto = ConversorHelper.String(item.CodProdutos);
                        produto.ds_produto = item.DescricaoProduto;
                        produto.ds_ncmproduto = item.NCMProduto;
                        produto.ds_unidade = item.UnidadeVenda;
                        produto.qt_produto = FormatHelper.ValorDecimalToString(item.QuantidadeLiquida, 2);
                    }
                }
            }

            return JsonHelper.SerializeObject(ReitaNova);
        }

        /// <summary>
        /// The cancellation body identifies the prescription by its code as text plus the number
        /// used in integration.
        /// </summary>
        private string MontaJsonCancelamento(Integracoes.Agrotoxicos.Entidades.Receita receita)
        {
            ReceitaCancelar receitaCancelamento = new ReceitaCancelar();
            receitaCancelamento.codigo_receita = ConversorHelper.String(receita.CodReceitaAgronomica);
            receitaCancelamento.nu_receita = receita.NumeroReceitaIntegracao;

            return JsonHelper.SerializeObject(receitaCancelamento);
        }

        private LoteRetornoReceita PostIncluir(StringBuilder lote)
        {
            string complemento = @"receituarios/emitir-dados-receita-lote";

            // Turns the comma-joined objects into a JSON array, the single body of the batch
            // request.
            string json = "[" + lote.ToString() + "]";

            string jsonRetorno = new Comunicacao(_configuracoesSIDAGO.UrlBase, complemento).PostJsonAsync(json, SIDAGOHelper.RetornaParametros(_configuracoesSIDAGO));

            return JsonHelper.DeserializeObject<LoteRetornoReceita>(jsonRetorno);
        }

        /// <summary>
        /// Cancellation uses PUT on its own endpoint, unlike the batch POST.
        /// </summary>
        private RetornoReceitaCancelar PutCancelar(string json)
        {
            string complemento = @"receituarios/cancelar-receita";

            string jsonRetorno = new Comunicacao(_configuracoesSIDAGO.UrlBase, complemento).PutJsonAsync(json, SIDAGOHelper.RetornaParametros(_configuracoesSIDAGO));

            return JsonHelper.DeserializeObject<RetornoReceitaCancelar>(jsonRetorno);
        }
    }
}

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO.Receitas.Model
{
    /// <summary>
    /// One per diagnosis; area_aplicacao stays a decimal while the quantity is sent as formatted
    /// text.
    /// </summary>
    public class Item
    {
        public string produto { get; set; }
        public string praga { get; set; }
        public string tipo_aplicacao { get; set; }
        public string quantidade_adquirir { get; set; }
        public string unidade_medida_adquirir { get; set; }
        public decimal area_aplicacao { get; set; }
    }

    public class NotaFiscal
    {
        public string ds_chaveacesso { get; set; }
        public string ds_razaosocial { get; set; }
        public string ds_cpfcnpj { get; set; }
        public string dt_emissao { get; set; }
        public string ds_endereco { get; set; }
        public string ds_bairro { get; set; }
        public string ds_municipio { get; set; }
        public string ds_uf { get; set; }
        public List<Produto> produtos { get; set; }
    }

    public class Produto
    {
        public string ds_produto { get; set; }
        public string ds_ncmproduto { get; set; }
        public string ds_unidade { get; set; }
        public string qt_produto { get; set; }
    }

    /// <summary>
    /// Batch item; nota_fiscal is left null when the prescription has no linked notes.
    /// </summary>
    public class Receita
    {
        public string codigo_receita { get; set; }
        public string nome_agronomo { get; set; }
        public string cpf_agronomo { get; set; }
        public string nome_produtor { get; set; }
        public string documento_produtor { get; set; }
        public string num_inscricao { get; set; }
        public string nome_propriedade { get; set; }
        public string municipio { get; set; }
        public string cod_cultura { get; set; }
        public string cnpj_comerciante { get; set; }
        public string nome_comerciante { get; set; }
        public string situacao { get; set; }
        public string dt_emissao { get; set; }
        public List<Item> itens { get; set; }
        public List<NotaFiscal> nota_fiscal { get; set; }
    }

    public class ReceitaCancelar
    {
        public string codigo_receita { get; set; }
        public string nu_receita { get; set; }
    }

    /// <summary>
    /// Batch reply: receitas_validas and receitas_invalidas carry per-prescription outcomes, while
    /// messages, read through StringOrArrayConverter, signals a failure of the whole batch to
    /// EnviarReceitas.
    /// </summary>
    public class LoteRetornoReceita
    {
        public bool result { get; set; }
        public List<ReceitasValida> receitas_validas { get; set; }
        public List<ReceitasInvalida> receitas_invalidas { get; set; }
        [JsonConverter(typeof(StringOrArrayConverter))]
        public List<string> messages { get; set; }
        public int total { get; set; }
    }

    public class RetornoReceitaCancelar
    {
        public bool result { get; set; }
        [JsonConverter(typeof(StringOrArrayConverter))]
        public List<string> messages { get; set; }
        public int total { get; set; }
    }

    /// <summary>
    /// Unlike the reply-level messages, these are a plain list with no converter.
    /// </summary>
    public class ReceitasInvalida
    {
        public string codigo_receita { get; set; }
        public string cpf_agronomo { get; set; }
        public List<string> messages { get; set; }
    }

    public class ReceitasValida
    {
        public string codigo_receita { get; set; }
        public string cpf_agronomo { get; set; }
        public string nu_receita { get; set; }
    }
}
