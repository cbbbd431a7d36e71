/*
 * Enumerations that configure the report generator: where a component gets its data, which input
 * control it shows, a field's data type, what a parameter feeds and how a filter compares. Every
 * member has a Description attribute holding its Portuguese display text. All values are explicit
 * and start at 1, so a default 0 matches no member of any of these types.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Component source: data from the database (1) or a custom one (2).
    /// </summary>
    public enum GeradorRelatoriosTipoComponente {
        [Description("Banco de Dados")]
        BancoDados = 1,
        [Description("Personalizado")]
        Personalizado = 2,
    }

    /// <summary>
    /// Values 1 to 6 are generic input controls; 7 to 37 are pick lists of ERP records, ordered
    /// alphabetically by their description text.
    /// </summary>
    public enum GeradorRelatoriosComponente
    {
        [Description("Checkbox/Caixa de Seleção")]
        Checkbox = 1,

        [Description("Data")]
        Data = 2,

        [Description("Lista")]
        Lista = 3,

        [Description("Período")]
        Periodo = 4,

        [Description("Radio Button/Botão de Opção")]
        RadioButton = 5,

        [Description("Texto")]
        Texto = 6,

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

        /// <summary>
        /// Members are numbered explicitly, so a new list can sit anywhere in alphabetical order as
        /// long as it takes an unused number such as 38 and existing numbers stay unchanged.
        /// </summary>
        [Description("Lista de Vendedores")]
        ListaVendedores = 37
    }

    /// <summary>
    /// Field data type: alphanumeric text, integer, or value.
    /// </summary>
    public enum GeradorRelatoriosTipoCampo
    {
        [Description("Alfanumérico")]
        Alfanumerico = 1,

        [Description("Inteiro")]
        Inteiro = 2,

        [Description("Valor")]
        Valor = 3
    }

    /// <summary>
    /// Whether a parameter goes to the report itself (1) or into its SQL query (2).
    /// </summary>
    public enum GeradorRelatoriosTipoParametro
    {
        [Description("Parâmetro de Relatório")]
        ParametroRelatorio = 1,

        [Description("Parâmetro de Consulta SQL")]
        ParametroConsultaSQL = 2
    }

    /// <summary>
    /// Comparison operators for filters, ordered from less-than (1) up to greater-than (6).
    /// </summary>
    public enum GeradorRelatoriosOperacao
    {
        [Description("Menor que")]
        Menor = 1,

        [Description("Menor ou Igual à")]
        MenorIgual = 2,

        [Description("Igual à")]
        Igual = 3,

        [Description("Diferente de")]
        DiferenteDe = 4,

        [Description("Maior ou Igual que")]
        MaiorIgual = 5,

        [Description("Maior que")]
        Maior = 6,

        /// <summary>
        /// Per its description, this combines greater-or-equal with less-or-equal, an inclusive
        /// range that needs two bounds instead of one.
        /// </summary>
        [Description("Maior ou Igual que, Menor ou Igual que")]
        MaiorIgualMenorIgual = 7
    }
}
