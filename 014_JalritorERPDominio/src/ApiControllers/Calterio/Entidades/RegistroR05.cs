namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R05 is a receipt item line. Cancelado always returns false and IAT always returns
    /// "A", so neither of these can be set per item. ValorTotalLiquido follows the same formula as
    /// J2: Quantidade times ValorUnitario minus discount plus surcharge.
    /// </summary>
    public class RegistroR05
    {
        /// <summary>
        /// Número de Fabricação do ECF
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Contador Sequencial de Redução Z
        /// </summary>
        public int ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Número do Usuário PAF-ECF
        /// Fixo no 1
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Contador de Cupom Fiscal
        /// Sequencial dos R6
        /// </summary>
        public int CCF { get; set; }
        /// <summary>
        /// Número do Item do Cupom Fiscal
        /// Sequencial dos R7 em seus R6 respectivos
        /// </summary>
        public int NumeroItem { get; set; }
        /// <summary>
        /// Código do Item de Produto
        /// </summary>
        public int CodProdutos { get; set; }
        /// <summary>
        /// Descrição do Item de Produto ou Serviço
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Quantidade Vendida
        /// </summary>
        public decimal Quantidade { get; set; }
        /// <summary>
        /// Unidade de Medida de Comercialização
        /// </summary>
        public string Unidade { get; set; }
        /// <summary>
        /// Valor Unitário do Item de Produto
        /// </summary>
        public decimal ValorUnitario { get; set; }
        /// <summary>
        /// Valor de Desconto
        /// </summary>
        public decimal ValorDesconto { get; set; }
        /// <summary>
        /// Valor de Acréscimo
        /// </summary>
        public decimal ValorAcrescimo { get; set; }
        /// <summary>
        /// Valor Total Líquido Resultado da operação (Quantidade * Preço Unitário - Desconto + Acréscimo)
        /// </summary>
        public decimal ValorTotalLiquido { get; set; }
        /// <summary>
        /// Informar o Código do Totalizador Parcial assim como for cadastrado no Totalizador Parcial do ECF. 
        /// Valor será validado no ato da gravação
        /// </summary>
        public string CodigoTotalizador { get; set; }
        /// <summary>
        /// Indicador de Cancelamento do Item da Venda - o campo deve ser informado com valor "N" esse campo especifico não indica se a venda foi cancelada, dentro do processo de Calterio não faz sentido se ter um R05 de um item de venda cancelada
        /// </summary>
        public bool Cancelado { get { return false; } }
        /// <summary>
        /// IAT – Indicador de Arredondamento no Item de Produto - Normalmente Truncado sendo "A"
        /// </summary>
        public string IAT { get { return "A"; } }
        /// <summary>
        /// IPPT – Indicador de Produção do Item de Produto Validar conforme Cadastro do NCM no TIPI
        /// </summary>
        public string IPPT { get; set; }
    }
}
