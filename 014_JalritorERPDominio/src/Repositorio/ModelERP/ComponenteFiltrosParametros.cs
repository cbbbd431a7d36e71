/*
 * Kinds of input control a report generator parameter filter can use. Values 1 to 6 are generic
 * controls (checkbox, date, list, period, radio button, text), and 7 to 44 are lists of specific
 * registers, with every value unique and no gaps. Each Description holds the label text for its
 * option.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Componentes do Filtro de Paramêtros do Gerador de Relatórios
    /// </summary>
    public enum ComponenteFiltrosParametros
    {
        /// <summary>
        /// Checkbox is 1 and nothing maps to 0, so an unset field holds no valid component.
        /// </summary>
        [Description("Checkbox/Caixa de Seleção")]
        Checkbox = 1,

        [Description("Data")]
        Data = 2,

        /// <summary>
        /// Lista is the generic list, separate from the specific Lista members that start at 7.
        /// </summary>
        [Description("Lista")]
        Lista = 3,

        [Description("Período")]
        Periodo = 4,

        [Description("Radio Button/Botão de Opção")]
        RadioButton = 5,

        [Description("Texto")]
        Texto = 6,

        /// <summary>
        /// From here to 37, members are numbered in alphabetical order of their Descriptions, from
        /// Atividades de Clientes to Vendedores.
        /// </summary>
        [Description("Lista de Atividades de Clientes")]
        ListaClientesAtividades = 7,

        [Description("Lista de Bancos")]
        ListaBancos = 8,

        [Description("Lista de Categorias de Produtos")]
        ListaProdutosCategorias = 9,

        [Description("Lista de Centros de Custo")]
        ListaCentrosCusto = 10,

        [Description("Lista de Cidades")]
        ListaCidades = 11,

        [Description("Lista de Clientes")]
        ListaClientes = 12,

        [Description("Lista de Componentes")]
        ListaComponentes = 13,

        [Description("Lista de Culturas de Produtos")]
        ListaProdutosCulturas = 14,

        [Description("Lista de Embalagens de Produtos")]
        ListaProdutosEmbalagens = 15,

        [Description("Lista de Empresas")]
        ListaEmpresas = 16,

        [Description("Lista de Estados")]
        ListaEstados = 17,

        [Description("Lista de Fornecedores de Produtos")]
        ListaProdutosFornecedores = 18,

        [Description("Lista de Funcionarios")]
        ListaFuncionarios = 19,

        [Description("Lista de Grades de Produtos")]
        ListaProdutosGrades = 20,

        [Description("Lista de Grupos de Produtos")]
        ListaProdutosGrupos = 21,

        [Description("Lista de Históricos")]
        ListaHistoricos = 22,

        [Description("Lista de Marcas de Produtos")]
        ListaProdutosMarcas = 23,

        [Description("Lista de Naturezas de Operação")]
        ListaNaturezasOperacao = 24,

        [Description("Lista de Planos de Contas")]
        ListaPlanosContas = 25,

        /// <summary>
        /// ListaProdutos, 26, is the plain product list, distinct from product attribute lists such
        /// as ListaProdutosGrupos.
        /// </summary>
        [Description("Lista de Produtos")]
        ListaProdutos = 26,

        [Description("Lista de Regiões")]
        ListaRegioes = 27,

        [Description("Lista de Rotas")]
        ListaRotas = 28,

        [Description("Lista de Situações de Títulos")]
        ListaTitulosSituacoes = 29,

        [Description("Lista de Status de Pedidos")]
        ListaPedidosStatus = 30,

        [Description("Lista de Status de Pré-Venda")]
        ListaPreVendaStatus = 31,

        [Description("Lista de Tabelas de Preço")]
        ListaTabelasPreco = 32,

        [Description("Lista de Técnicos de Receitas")]
        ListaTecnicoReceitas = 33,

        [Description("Lista de Tipo de Estoque")]
        ListaTipoEstoque = 34,

        [Description("Lista de Transportadores")]
        ListaTransportadores = 35,

        [Description("Lista de Usuários")]
        ListaUsuarios = 36,

        [Description("Lista de Vendedores")]
        ListaVendedores = 37,

        /// <summary>
        /// Values 38 to 44, CRM lists among them, follow no alphabetical order; numbering simply
        /// continues by addition.
        /// </summary>
        [Description("Lista CRM - Contas")]
        ListaCRMContas = 38,

        [Description("Lista CRM - Produtos do CRM")]
        ListaCRMProdutos = 39,

        [Description("Lista de Grupo de Similaridades")]
        ListaGrupoSimilaridade = 40,

        [Description("Lista de Forma de Contratos de Compra")]
        ListaContratosCompra = 41,

        [Description("Lista de Forma de Contratos de Venda")]
        ListaContratosVenda = 42,

        [Description("Lista de Veículos")]
        ListaVeiculos = 43,

        /// <summary>
        /// ListaCRMResponsaveis, 44, is the highest value; the trailing comma lets another member
        /// follow without editing this line.
        /// </summary>
        [Description("Lista CRM - Responsáveis")]
        ListaCRMResponsaveis = 44,

    }
}
