namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Representa os dados de envio para a SISDEV.
    /// </summary>
    internal class NotaDevolucao
    {
        /// <summary>
        /// Obtém ou define a estrutura com os dados da nota para envio de agrotóxicos no sistema da SISDEV.
        /// </summary>
        public NotaDevolucaoAgrotoxicos notaAgrotoxicos;

        /// <summary>
        /// Obtém ou define a estrutura com os dados da nota para envio de sementes no sistema da SISDEV.
        /// </summary>
        public NotaDevolucaoSementes notaSementes;

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="NotaDevolucao"/>.
        /// </summary>
        public NotaDevolucao()
        {
            // Both payloads are always created, but only the one that matches the movement type
            // gets filled and serialized. The other is never sent, because only the selected
            // member is passed to the serializer.
            this.notaAgrotoxicos = new NotaDevolucaoAgrotoxicos();
            this.notaSementes = new NotaDevolucaoSementes();
        }
    }

    /// <summary>
    /// Representa os dados de devolução enviados para a SISDEV para operações de agrotoxicos.
    /// </summary>
    internal class NotaDevolucaoAgrotoxicos
    {
        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="NotaDevolucaoAgrotoxicos"/>.
        /// </summary>
        public NotaDevolucaoAgrotoxicos()
        {
            // The list starts out empty so that items can be added right away. A note with no
            // items is serialized with an empty array rather than null.
            this.itens = new List<ItemDevolucao>();
        }

        /// <summary>
        /// Obtém ou define o código da nota de devolução gerado no sistema da empresa.
        /// </summary>
        public long codLancamentoUsuario { get; set; }

        /// <summary>
        /// Obtém ou define o cnpj da empresa.
        /// </summary>
        public string cnpjRevenda { get; set; }

        /// <summary>
        /// Obtém ou define o hash da empresa.
        /// </summary>
        public string hashRevenda { get; set; }

        /// <summary>
        /// Obtém ou define o código da nota de saída do qual a nota esta sendo devolvida.
        /// </summary>
        public long codSaidaLancamentoUsuario { get; set; }

        /// <summary>
        /// Obtém ou define a data de emissão da devolução.
        /// </summary>
        public DateTime dataDevolucao { get; set; }

        /// <summary>
        /// Obtém ou define a observação da nota.
        /// </summary>
        public string observacao { get; set; }

        /// <summary>
        /// Obtém ou define a listas com os dados dos itens da nota.
        /// </summary>
        public List<ItemDevolucao> itens { get; set; }
    }

    /// <summary>
    /// Representa a estrutura com as informações dos itens da nota de devolução para envio para a SISDEV para operações de agrotoxicos.
    /// </summary>
    internal class ItemDevolucao
    {
        /// <summary>
        /// Obtém ou define o código do produto no sistema da SISDEV.
        /// </summary>
        public int codProduto { get; set; }

        /// <summary>
        /// Obtém ou define o número do lote do produto.
        /// </summary>
        public string lote { get; set; }

        /// <summary>
        /// Obtém ou define a quantidade de embalagens do produto da nota.
        /// </summary>
        public int qntProduto { get; set; }
    }
}
