/*
 * Enumerations shared across the library for validation stages, message and notification kinds,
 * field formats, grid visibility, logo sizes and similar choices. Many enums add alias members
 * after their base members. An alias takes an existing member's value, so code that stores or
 * compares the number cannot tell the names apart. Members given new numbers extend the set
 * instead. Several enums carry Description attributes with display text.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// Char values store the character code, so Total is 84 and Parcial is 80 as integers.
    /// </summary>
    public enum TituloFormaPagamento
    {
        Total = 'T',
        Parcial = 'P'
    }

    public enum EstadoCivil
    {
        /// <summary>
        /// Não Informado
        /// </summary>
        [Description("Não Informado")]
        NaoInformado = 0,
        /// <summary>
        /// Solteiro(a)
        /// </summary>
        [Description("Solteiro (a)")]
        Solteiro = 1,
        /// <summary>
        /// Casado(a)
        /// </summary>
        [Description("Casado (a)")]
        Casado = 2,
        /// <summary>
        /// Divorciado(a)
        /// </summary>
        [Description("Divorciado (a)")]
        Divorciado = 3,
        /// <summary>
        /// Viúvo(a)
        /// </summary>
        [Description("Viúvo (a)")]
        Viuvo = 4
    }

    /// <summary>
    /// The four base stages are 0 to 3, and every alias below equals one of them. With several
    /// names on one value, ToString may return any of those names, so compare values and not names.
    /// </summary>
    public enum TipoDeValidacao
    {
        AoIncluir = 0,
        AoAtualizar = 1,
        AoCancelar = 2,
        AoExcluir = 3,

        // names the callers use: for a new, changed, cancelled or deleted record (saving a new
        // record included), and kinds of their own
        Incluir = AoIncluir,
        Inserir = AoIncluir,
        Insert = AoIncluir,
        Inclusao = AoIncluir,
        Insercao = AoIncluir,
        Cadastrar = AoIncluir,
        Cadastro = AoIncluir,
        CADASTRO = AoIncluir,
        Novo = AoIncluir,
        Criar = AoIncluir,
        Criacao = AoIncluir,
        Create = AoIncluir,
        Add = AoIncluir,
        Adicionar = AoIncluir,
        ADICIONAR = AoIncluir,
        INCLUI = AoIncluir,
        INCLUIR = AoIncluir,
        INCLUSAO = AoIncluir,
        INSERIR = AoIncluir,
        INSERT = AoIncluir,
        Incluindo = AoIncluir,
        NovaEntidade = AoIncluir,
        ModeloNovo = AoIncluir,
        I = AoIncluir,
        CriacaoSemVerificarNulos = AoIncluir,
        ValidacaoInsercao = AoIncluir,
        ValidarCadastro = AoIncluir,
        Importar = AoIncluir,
        Gravar = AoIncluir,
        GRAVAR = AoIncluir,
        Gravacao = AoIncluir,
        Salvar = AoIncluir,
        Save = AoIncluir,
        SaveChanges = AoIncluir,
        SavingChanges = AoIncluir,
        Persistir = AoIncluir,
        Alterar = AoAtualizar,
        Editar = AoAtualizar,
        Alteracao = AoAtualizar,
        Update = AoAtualizar,
        Atualizar = AoAtualizar,
        Edicao = AoAtualizar,
        Atualizacao = AoAtualizar,
        EDICAO = AoAtualizar,
        EDITAR = AoAtualizar,
        ALTERA = AoAtualizar,
        ALTERACAO = AoAtualizar,
        A = AoAtualizar,
        Edit = AoAtualizar,
        Editando = AoAtualizar,
        EditarEntidade = AoAtualizar,
        EdicaoSemEntidade = AoAtualizar,
        EdicaoSemVerificarNulos = AoAtualizar,
        ModeloEditado = AoAtualizar,
        TipoUpdate = AoAtualizar,
        CHANGE = AoAtualizar,
        ValidacaoAlteracao = AoAtualizar,
        ValidarAlteracao = AoAtualizar,
        Cancelar = AoCancelar,
        Excluir = AoExcluir,
        Exclusao = AoExcluir,
        Delete = AoExcluir,
        Deletar = AoExcluir,
        EXCLUIR = AoExcluir,
        EXCLUI = AoExcluir,
        EXCLUSAO = AoExcluir,
        Remocao = AoExcluir,
        Remove = AoExcluir,
        Remover = AoExcluir,
        Delecao = AoExcluir,
        Deleting = AoExcluir,
        Excluindo = AoExcluir,
        ExcluirEntidade = AoExcluir,
        TipoDelete = AoExcluir,
        ValidarExclusao = AoExcluir,
        /// <summary>
        /// Kinds of their own continue the numbering from 4 so they never equal one of the four
        /// base stages.
        /// </summary>
        Nenhum = 4,
        Geral = 5,
        Lato = 6,
        Stricto = 7,
        Emissao = 8,
        ClienteAD = 9,
        Autenticar = 10,
        Validacao = 11,
        NotValidating = 12,
        ApenasRegrasDeNegocio = 13
    }

    /// <summary>
    /// original gets 0 implicitly and Normal aliases it; the other members' values equal the number
    /// in their names.
    /// </summary>
    public enum TamanhoLogoProduto
    {
        original,
        _100 = 100,
        _300 = 300,

        // names the callers use
        Normal = original
    }

    /// <summary>
    /// No explicit values, so members number 0 to 5 by position; reordering them changes any stored
    /// number.
    /// </summary>
    public enum TipoDeMensagem
    {
        Aviso,
        Erro,
        Sucesso,
        Confirmacao,
        ConfirmacaoPromptBox,
        SimNao
    }

    /// <summary>
    /// Numbered 0 to 4 by position, so Cancelar is the default value of an unset field.
    /// </summary>
    public enum TipoDeRetornoMensagem
    {
        Cancelar,
        Confirmar,
        OK,
        Sim,
        Nao
    }

    /// <summary>
    /// Each Description holds the lowercase text, and the upper-case aliases repeat it so reading
    /// the attribute gives the same text for either name.
    /// </summary>
    public enum TypeNotificator
    {
        [Description("error")]
        Error,
        [Description("success")]
        Success,
        [Description("warning")]
        Warning,
        [Description("info")]
        Info,
        [Description("default")]
        Default,

        // names the callers use
        [Description("error")]
        ERROR = Error,
        [Description("success")]
        SUCCESS = Success,
        [Description("warning")]
        WARNING = Warning,
        [Description("info")]
        INFO = Info,
        /// <summary>
        /// UiFeedbackTradicional and Requerido take 5 and 6, the values right after Default at 4,
        /// so they are distinct members and not aliases.
        /// </summary>
        UiFeedbackTradicional = 5,
        Requerido = 6
    }

    /// <summary>
    /// Values do not follow declaration order: Receita is 3 and Nenhum is 2, so sorting by value
    /// puts Nenhum before Receita.
    /// </summary>
    public enum TipoDeDespesaContabilidade
    {

        [Description("Custo Variável")]
        CustoVariavel = 0,
        [Description("Custo Fixo")]
        CustoFixo = 1,
        [Description("Receita")]
        Receita = 3,
        [Description("Nenhum")]
        Nenhum = 2
        
    }
    
    public enum TipoDeSaldo
    {
        [Description("Geral")]
        Geral,
        [Description("Positivo")]
        Positivo,
        [Description("Negativo")]
        Negativo
    }

    /// <summary>
    /// Members are numbered 0 to 9 by position, so adding one in the middle shifts the values of
    /// those after it.
    /// </summary>
    public enum DateInterval
    {
        Day,
        DayOfYear,
        Hour,
        Minute,
        Month,
        Quarter,
        Second,
        Weekday,
        WeekOfYear,
        Year
    }

    /// <summary>
    /// Like TamanhoLogoProduto, but with an extra 150 size; original is 0 and Normal aliases it.
    /// </summary>
    public enum TamanhoLogoEmpresa
    {
        original,
        _100 = 100,
        _150 = 150,
        _300 = 300,

        // names the callers use
        Normal = original
    }

    /// <summary>
    /// Geral is -2 and ApenasNumero is -1. Each ApenasValor_n has value n, from 0 to 10, and
    /// ApenasData follows at 11.
    /// </summary>
    public enum TipoDeCampo
    {
        Geral = -2,
        ApenasNumero = -1,
        ApenasValor_0 = 0,
        ApenasValor_1 = 1,
        ApenasValor_2 = 2,
        ApenasValor_3 = 3,
        ApenasValor_4 = 4,
        ApenasValor_5 = 5,
        ApenasValor_6 = 6,
        ApenasValor_7 = 7,
        ApenasValor_8 = 8,
        ApenasValor_9 = 9,
        ApenasValor_10 = 10,
        ApenasData = 11,

        // names the callers use
        Automatico = Geral,
        Vazio = Geral,
        Inteiro = ApenasNumero,
        /// <summary>
        /// Each DecimalN alias equals ApenasValor_N; for example Valor2Casas, Decimal2 and
        /// ApenasValor_2 are all 2.
        /// </summary>
        Decimal0 = ApenasValor_0,
        Decimal1 = ApenasValor_1,
        Decimal2 = ApenasValor_2,
        Decimal3 = ApenasValor_3,
        Decimal4 = ApenasValor_4,
        Decimal5 = ApenasValor_5,
        Decimal6 = ApenasValor_6,
        Decimal7 = ApenasValor_7,
        Decimal8 = ApenasValor_8,
        Decimal9 = ApenasValor_9,
        Decimal10 = ApenasValor_10,
        Valor2Casas = ApenasValor_2,
        Valor5Casas = ApenasValor_5,
        /// <summary>
        /// New kinds start at 12, after ApenasData, and ApenasDecimais aliases Decimal.
        /// </summary>
        Decimal = 12,
        ApenasDecimais = Decimal,
        Hora = 13,
        Cambio = 14,
        DecimalComAltaPrecisaoDeVenda = 15,
        DecimalComAltaPrecisaoDeCustoMedio = 16,
        DecimalComAltaPrecisaoDeQuantidade = 17,
        DecimalComAltaPrecisaoDeMoeda = 18,
        DecimalComAltaPrecisaoDeCusto = 19,
        DecimalComAltaPrecisaoDeFrete = 20
    }

    public enum TipoDeIntervaloData
    {
        [Description("Não repetir")]
        NaoRepetir = 0,
        [Description("Todos os dias")]
        TodosOsDias = 1,
        [Description("Semanal")]
        Semanal = 2,
        [Description("Mensal")]
        Mensal = 3
    }

    public enum TipoDeIntervaloDictionaryIntervaloData : int
    {
        [Description("Mês/An0")]
        MesAno = 0
    }

    /// <summary>
    /// The six base members are 0 to 5, and the aliases below share those values, so a check on
    /// OcultaTablet also matches SomenteEmSm and VisivelEmTabletsPadraoEDesktops.
    /// </summary>
    public enum VisibilidadeGridView
    {
        Oculta = 0,
        OcultaSmartphone = 1,
        OcultaTablet = 2,
        OcultaTabletSmartphone = 3,
        OcultaDescktopTabletSmartphone = 4, 
        RenderizarComoHTML = 5,

        // names the callers use
        NuncaVisivel = Oculta,
        OcultaSempre = Oculta,
        Invisivel = Oculta,
        SomenteEmXs = OcultaSmartphone,
        VisivelEmTodos = OcultaSmartphone,
        SomenteEmSm = OcultaTablet,
        VisivelEmTabletsPadraoEDesktops = OcultaTablet,
        SomenteEmMd = OcultaTabletSmartphone,
        VisivelEmDesktops = OcultaTabletSmartphone,
        ApenasPC = OcultaTabletSmartphone,
        SomenteEmLg = OcultaDescktopTabletSmartphone,
        VisivelApenasEmMobile = OcultaDescktopTabletSmartphone,
        SempreVisivelEmCelulas = RenderizarComoHTML,
        OcultaVisibilyShort = RenderizarComoHTML,
        /// <summary>
        /// VisibilidadeGeral and SomenteNaEdicao take the new values 6 and 7.
        /// </summary>
        VisibilidadeGeral = 6,
        SomenteNaEdicao = 7
    }
}
