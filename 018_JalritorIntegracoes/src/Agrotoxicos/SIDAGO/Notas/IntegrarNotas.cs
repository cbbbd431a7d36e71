/*
 * Links notes to a prescription in SIDAGO, sending one POST per note, and reports each result as a
 * NotaRetorno. EnviarNotas loops over the notes. For each one, MontaJsonEnvio wraps the fiscal
 * note built by MontarNota with the note's NumeroReceita, and PostVincularNota sends it using the
 * ConfiguracoesSIDAGO given to the constructor. The reply's result flag and messages decide
 * Integrado and Motivo.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIDAGO.Notas.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO.Notas
{
    class IntegrarNotas
    {
        /// <summary>
        /// Set once by the constructor; every request reads its UrlBase and the parameters
        /// SIDAGOHelper builds from it.
        /// </summary>
        private Entidades.ConfiguracoesSIDAGO _configuracoesSIDAGO;
        internal IntegrarNotas(Entidades.ConfiguracoesSIDAGO configuracoesSIDAGO)
        {
            _configuracoesSIDAGO = configuracoesSIDAGO;
        }

        /// <summary>
        /// Returns one NotaRetorno per input note, in input order, since each note is sent and
        /// answered on its own.
        /// </summary>
        internal List<NotaRetorno> EnviarNotas(List<Integracoes.Agrotoxicos.Entidades.Nota> notas)
        {
            List<NotaRetorno> retornoNota = new List<NotaRetorno>();
            NotaRetorno nota = new NotaRetorno();
            RetornoVinculoNota retorno = new RetornoVinculoNota();

            foreach (Integracoes.Agrotoxicos.Entidades.Nota notaItem in notas)
            {
                try
                {
                    string json = MontaJsonEnvio(notaItem);

                    retorno = PostVincularNota(json);
                }
                catch (Exception ex)
                {
                    // Any failure while building or posting a note stops the loop and surfaces as
                    // RegraDeNegocioException with the message and inner exception, so no list is
                    // returned for notes already sent.
                    throw (new RegraDeNegocioException(ex.Message, ex.InnerException)); ;
                }

                nota = new NotaRetorno();
                nota.CodNotas = notaItem.CodNotas;
                // Each note needs at least one item; only the first item's product code is
                // reported.
                nota.CodProdutos = notaItem.NotaItens.FirstOrDefault().CodProdutos;
                nota.Lote = "0";
                nota.Motivo = SIDAGOHelper.TratarMotivos(retorno.messages);
                // A reply saying the notes are already linked to the prescription also counts as
                // integrated, so resending a linked note is reported as success.
                nota.Integrado = retorno.result || nota.Motivo.Contains("As Notas Fiscais já estão vinculadas à receita");
                retornoNota.Add(nota);
            }

            return retornoNota;
        }

        private string MontaJsonEnvio(Integracoes.Agrotoxicos.Entidades.Nota nota)
        {
            Model.Receita receita = new Model.Receita();
            receita.nu_receita = nota.NumeroReceita;
            receita.nota_fiscal = new List<Model.NotaFiscal>();
            receita.nota_fiscal.Add(MontarNota(nota));

            return JsonHelper.SerializeObject(receita);
        }
        /// <summary>
        /// Copies the client header fields and adds one product per NotaItem, in item order.
        /// </summary>
        public NotaFiscal MontarNota(Integracoes.Agrotoxicos.Entidades.Nota nota)
        {
            NotaFiscal notaNova = new NotaFiscal();
            notaNova.ds_chaveacesso = nota.ChaveAcesso;
            notaNova.ds_razaosocial = nota.NomeCliente;
            notaNova.ds_cpfcnpj = nota.CPFCNPJCliente;
            notaNova.dt_emissao = FormatHelper.Data(nota.DataEmissao);
            notaNova.ds_endereco = nota.EnderecoCliente;
            notaNova.ds_bairro = nota.BairroCliente;
            notaNova.ds_municipio = nota.NomeCidadeCliente;
            notaNova.ds_uf = nota.UfCliente;

            Model.Produto produto;
            notaNova.produtos = new List<Model.Produto>();
            foreach (Integracoes.Agrotoxicos.Entidades.NotaItem item in nota.NotaItens)
            {
                produto = new Model.Produto();
                notaNova.produtos.Add(produto);

                produto.ds_codigoproduto = ConversorHelper.String(item.CodProdutos);
                produto.ds_produto = item.DescricaoProduto;
                produto.ds_ncmproduto = item.NCMProduto;
                produto.ds_unidade = item.UnidadeVenda;
                // The net quantity is sent with 2 passed as precision; the Quantidade property and
                // its conversion are not read here.
                produto.qt_produto = FormatHelper.ValorDecimalToString(item.QuantidadeLiquida, 2);
            }

            return notaNova;
        }

        private RetornoVinculoNota PostVincularNota(string json)
        {
            // Relative path under UrlBase for linking fiscal notes to a prescription.
            string complemento = @"receituarios/vincular-nf-receita";

            string jsonRetorno = new Comunicacao(_configuracoesSIDAGO.UrlBase, complemento).PostJsonAsync(json, SIDAGOHelper.RetornaParametros(_configuracoesSIDAGO));

            return JsonHelper.DeserializeObject<RetornoVinculoNota>(jsonRetorno);
        }
    }
}

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO.Notas.Model
{
    /// <summary>
    /// Reply of the link endpoint; messages goes through StringOrArrayConverter into a list that
    /// TratarMotivos turns into the Motivo text.
    /// </summary>
    public class RetornoVinculoNota
    {
        public bool result { get; set; }
        [JsonConverter(typeof(StringOrArrayConverter))]
        public List<string> messages { get; set; }
        public int total { get; set; }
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

    /// <summary>
    /// Unlike the Produto model in the Receitas namespace, this one carries ds_codigoproduto,
    /// filled from CodProdutos.
    /// </summary>
    public class Produto
    {
        public string ds_codigoproduto { get; set; }
        public string ds_produto { get; set; }
        public string ds_ncmproduto { get; set; }
        public string ds_unidade { get; set; }
        public string qt_produto { get; set; }
    }

    /// <summary>
    /// Request body: nu_receita names the prescription and nota_fiscal lists the notes to link,
    /// here always exactly one.
    /// </summary>
    public class Receita
    {
        public string nu_receita { get; set; }
        public List<NotaFiscal> nota_fiscal { get; set; }
    }
}
