/*
 * Names the product columns for data import, each tagged with a Portuguese DescriptionAttribute
 * label that can be read back through reflection. No member sets a value, so the numbers are
 * implicit: Codigo is 0 and each following member is one higher, ending with
 * BaseCalculoCreditoPisCofins at 47 across 48 members. Inserting, removing or reordering a member
 * renumbers every member after it, so any stored or indexed use of these numbers shifts with it.
 */
#region

using System.ComponentModel;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades
{
    public enum ColunasProduto
    {
        /// <summary>
        /// Codigo holds 0, the enum's default value; its label says the code is generated when
        /// absent but is required when updating an existing product.
        /// </summary>
        [Description("Código do Produto (Caso não informado será gerado o código automaticamente, porem para atualizar ele é obrigatório)")]
        Codigo,

        [Description("Descrição *")]
        Descricao,

        [Description("Descrição Reduzida")]
        DescricaoReduzida,

        [Description("Grupo")]
        Grupo,

        [Description("Sub-Grupo")]
        SubGrupo,

        [Description("Divisão")]
        Divisao,

        [Description("Marca")]
        Marca,

        [Description("Categoria")]
        Categoria,

        [Description("Referência")]
        Referencia,

        [Description("Texto")]
        Texto,

        [Description("Sigla da Unidade de Medida *")]
        UnidadeMedidaSigla,

        [Description("Descrição da Unidade de Medida")]
        UnidadeMedidaDescricao,

        [Description("Peso Bruto")]
        PesoButo,

        [Description("Peso Líquido")]
        PesoLiquido,

        [Description("Origem (Caso não informada será importado com a origem 0")]
        Origem,

        [Description("CEST")]
        CEST,

        [Description("NCM * (Caso não importado sera atribuido o ncm 00")]
        NCM,

        /// <summary>
        /// Preco is 17, and Preco2 to Preco4 follow as 18, 19 and 20.
        /// </summary>
        [Description("Preço")]
        Preco,

        [Description("Preço 2")]
        Preco2,

        [Description("Preço 3")]
        Preco3,

        [Description("Preço 4")]
        Preco4,

        [Description("Quantidade de Estoque")]
        Estoque,

        [Description("Empresa do Estoque (Caso não informada será importado para a empresa 1)")]
        EmpresaEstoque,

        [Description("Tipo do Estoque (Caso não informado será importado para o local do estoque 1)")]
        TipoEstoque,

        [Description("Custo")]
        Custo,

        [Description("Custo Medio")]
        CustoMedio,

        [Description("Custo Reposicao")]
        CustoReposicao,

        [Description("Código de Barras")]
        CodigoBarras,

        /// <summary>
        /// The Ativo label asks for 0 for inactive or 1 for active; PermiteVendaFracionada and
        /// ControlaLote below use the same 0/1 convention in their labels.
        /// </summary>
        [Description("Ativo: 0 - Inativo e 1 - Ativo")]
        Ativo,

        [Description("CST (Região interna, R1 e R2)")]
        CST,

        [Description("CSOSN (Região interna, R1 e R2)")]
        CSOSN,

        [Description("Base de calculo do ICMS (Região interna, R1 e R2)")]
        BaseCalculoICMS,

        [Description("Alíquota do ICMS (Região interna, R1 e R2)")]
        AliquotaICMS,

        [Description("MVA (Região interna, R1 e R2)")]
        MVA,

        [Description("Permite Venda Factionada: 0 - NÃO, 1- SIM")]
        PermiteVendaFracionada,

        [Description("Controla Lote: 0 - NÃO, 1- SIM")]
        ControlaLote,

        [Description("Código Fornecedor 1")]
        Fornecedor1,

        [Description("Código Fornecedor 2")]
        Fornecedor2,

        [Description("Código Fornecedor 3")]
        Fornecedor3,

        //PisCofins

        [Description("PisCofins (0 - Isento, 1 - Tributado)")]
        PisCofins,
        /// <summary>
        /// From here the labels repeat the member names instead of giving readable Portuguese text.
        /// </summary>
        [Description("AliquotaPIS")]
        AliquotaPIS,
        [Description("AliquotaCOFINS")]
        AliquotaCOFINS,
        [Description("CSTPisCofinsEntrada")]
        CSTPisCofinsEntrada,
        [Description("CSTPisCOfinsSaida")]
        CSTPisCofinsSaida,
        [Description("CodTipoCreditoPisCofins")]
        CodTipoCreditoPisCofins,
        [Description("CodigoContribuicaoSocial")]
        CodigoContribuicaoSocial,
        [Description("NaturezaReceitaPisCofins")]
        NaturezaReceitaPisCofins,
        /// <summary>
        /// New columns appended after this member take 48 onwards and leave the existing numbers
        /// unchanged.
        /// </summary>
        [Description("BaseCalculoCreditoPisCofins")]
        BaseCalculoCreditoPisCofins
    }
}
