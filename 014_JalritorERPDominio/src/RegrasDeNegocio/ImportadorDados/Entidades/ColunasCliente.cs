/*
 * Declares six enums that name the columns of data-import layouts for customers, bank details,
 * stock and costs, financial titles, grids and state registrations. No member has an explicit
 * value, so each converts to its zero-based position in its own enum. Each Description is the
 * column text, and many texts also state a format, a code set or how the row finds its customer;
 * an asterisk ends the texts of several columns. The enums only hold these texts, and nothing here
 * checks any cell value.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades
{
    /// <summary>
    /// Customer columns run from Codigo at value 0 through ContribuinteICMS at 24. Inserting a
    /// member moves every later column's number; for example, Email would go from 16 to 17.
    /// </summary>
    public enum ColunasCliente
    {
        /// <summary>
        /// The text says Codigo may be blank for a new customer but is needed to update one; the
        /// enum itself enforces neither rule.
        /// </summary>
        [Description("Código do Cliente (Caso não informado será gerado o código automaticamente, porem para atualizar ele é obrigatório)")]
        Codigo,

        [Description("Descrição *")]
        Descricao,

        [Description("Nome Fantasia ou Apelido")]
        NomeFantasia,

        [Description("CPF ou CNPJ *")]
        CPFCNPJ,

        [Description("RG")]
        RG,

        [Description("Inscrição Estadual")]
        InscricaoEstadual,

        [Description("Inscrição Municipal")]
        InscricaoMunicipal,

        [Description("Data de Nascimento")]
        DataNascimento,

        [Description("Endereço *")]
        Endereco,

        [Description("Número *")]
        Numero,

        [Description("Complemento")]
        Complemento,

        [Description("Bairro *")]
        Bairro,

        [Description("Código da Cidade de IBGE")]
        CodigoCidadeIBGE,

        [Description("Nome da Cidade *")]
        Cidade,

        [Description("CEP *")]
        CEP,

        [Description("Ponto de Referência")]
        PontoReferencia,

        [Description("Email")]
        Email,

        /// <summary>
        /// The mobile and telephone texts each give two patterns, an 11-digit form and a 10-digit
        /// form, both with the first two digits in brackets.
        /// </summary>
        [Description("Celular [(00) 00000-0000 ou (00) 0000-0000]")]
        CelularNumero,

        [Description("Telefone [(00) 00000-0000 ou (00) 0000-0000]")]
        TelefoneNumero,

        [Description("Código do Vendedor")]
        CodVendedores,

        /// <summary>
        /// Ativo, Cliente, Fornecedor and Transportador, values 20 to 23, take flag digits per
        /// their texts: Ativo uses 0 or 1, and the other three use 1 to set the role.
        /// </summary>
        [Description("Ativo: 0 - Inativo e 1 - Ativo")]
        Ativo,

        [Description("Cliente: 1 - Indica que é Cliente")]
        Cliente,

        [Description("Fornecedor: 1 - Indica que é Fornecedor")]
        Fornecedor,

        [Description("Transportador: 1 - Indica que é Transportador")]
        Transportador,

        /// <summary>
        /// ContribuinteICMS, value 24, is the last customer column; its text treats an empty cell
        /// the same as 0.
        /// </summary>
        [Description("vazio ou 0 - Não Contribuinte ou 1 Contribuinte")]
        ContribuinteICMS
    }

    /// <summary>
    /// Bank-detail columns run from 0 to 6. A row names its customer by code or by CPF/CNPJ, and
    /// the texts say the code wins when present, with the document as the fallback.
    /// </summary>
    public enum ColunasDadosBancarios
    {
        [Description("Código do Cliente - (Se informado será localizado o cliente pelo código)")]
        CodigoCliente,

        [Description("CPF/CNPJ do Cliente - (Se não informado o código do cliente será utilizado o CPF/CNPJ para localizar o cliente)")]
        CPFCNPJCliente,

        [Description("Banco *")]
        Banco,

        [Description("Conta *")]
        Conta,

        [Description("Agência *")]
        Agencia,

        [Description("Observações")]
        Observacoes,

        [Description("Telefone [(00) 00000-0000 ou (00) 0000-0000]")]
        Telefone
    }

    /// <summary>
    /// Stock and cost columns run from 0 to 11. Every column after CodigoProduto has an asterisk in
    /// its text, and the first three do not.
    /// </summary>
    public enum ColunasEstoqueCustos
    {
        [Description("Código da Empresa")]
        CodigoEmpresa,

        [Description("Tipo de Estoque")]
        TipoDeEstoque,

        [Description("Código do Produto")]
        CodigoProduto,

        [Description("Estoque Mínimo *")]
        EstoqueMinimo,

        [Description("Estoque Máximo *")]
        EstoqueMaximo,

        [Description("Quantidade de Estoque *")]
        QuantidadeEstoque,

        [Description("Lote *")]
        Lote,

        [Description("Data Fabricação *")]
        DataFabricacao,

        [Description("Data Validade *")]
        DataValidade,

        [Description("Custo *")]
        Custo,

        [Description("Custo Médio *")]
        CustoMedio,

        [Description("Local do Estoque *")]
        LocalEstoque
    }

    /// <summary>
    /// Financial title columns run from 0 to 25, making this the largest enum here. The card
    /// fields, TipoCartao through CodPlanoContasTaxaCartao, occupy values 18 to 25 at the end.
    /// </summary>
    public enum ColunasFinanceiroTitulos
    {
        [Description("Código da Empresa *")]
        CodigoEmpresa,

        /// <summary>
        /// Tipo's text asks for a letter, R for receivable or P for payable, rather than a number.
        /// </summary>
        [Description("Tipo (R=Receber, P=Pagar) *")]
        Tipo,

        [Description("Código do Cliente - (Se informado será localizado o cliente pelo código)")]
        CodigoCliente,

        [Description("CPF/CNPJ do Cliente - (Se não informado o código do cliente será utilizado o CPF/CNPJ para localizar o cliente)")]
        CPFCNPJCliente,

        [Description("Número *")]
        Numero,

        [Description("Sequencia *")]
        Sequencia,

        [Description("Código do Plano de Contas *")]
        CodigoPlanoConta,

        [Description("Código do Tipo de Documento *")]
        CodFinanceiroTipoDocumento,

        [Description("Código da Situação")]
        CodigoSituacao,

        [Description("Data de Emissão *")]
        DataEmissao,

        [Description("Data de Vencimento *")]
        DataVencimento,

        /// <summary>
        /// DataProgramacao, value 11, may be left empty; its text says the due date, DataVencimento
        /// at value 10, is used instead.
        /// </summary>
        [Description("Data de Programação (caso não informada, o sistema utilizará a data de vencimento")]
        DataProgramacao,

        [Description("Valor do Documento *")]
        Valor,

        [Description("Código do Banco")]
        CodigoBanco,

        [Description("Nosso Número")]
        NossoNumero,

        [Description("Código do Centro de Custo")]
        CodigoCentroCusto,

        [Description("Código do Sub Centro de Custo")]
        CodigoSubCentroCusto,

        [Description("Observações/Histórico")]
        Historico,

        /// <summary>
        /// Per its text, TipoCartao's cell code is 0 for credit and 1 for debit; no enum in this
        /// file carries those codes.
        /// </summary>
        [Description("Tipo do Cartão - (0 - Crédito, 1 - Débito)")]
        TipoCartao,

        [Description("Parcela do cartão")]
        ParcelaCartao,

        [Description("Total de parcelas do cartão")]
        TotalParcelasCartao,

        [Description("Código de Autorização do Cartão")]
        IDTransacaoCartao,

        [Description("NSU do Cartão")]
        NSUCartao,

        [Description("Valor da Taxa do Cartão")]
        ValorTaxaCartao,

        [Description("Codigo da Bandeira do Cartão")]
        CodBandeirasCartao,

        [Description("Codigo do Plano de Contas da Taxa do Cartão")]
        CodPlanoContasTaxaCartao

    }

    /// <summary>
    /// Grid columns run from 0 to 6; Linha and Coluna, at values 4 and 5, precede the stock
    /// quantity at 6.
    /// </summary>
    public enum ColunasGrade
    {
        /// <summary>
        /// The text says a missing product code makes DescricaoProduto, value 1, the lookup key
        /// instead.
        /// </summary>
        [Description("Código do Produto (Caso não informado será utilizada a descrição para localizar o produto)")]
        CodigoProduto,

        [Description("Descrição do Produto")]
        DescricaoProduto,

        [Description("Código da Empresa")]
        CodigoEmpresa,

        [Description("Descrição da Grade")]
        DescricaoGrade,

        [Description("Linha")]
        Linha,

        [Description("Coluna")]
        Coluna,

        [Description("Estoque")]
        Estoque
    }

    /// <summary>
    /// State-registration columns run from 0 to 14 and reuse the bank-detail columns' texts for
    /// looking up the customer by code first, then by CPF/CNPJ.
    /// </summary>
    public enum ColunasInscricaoEstadual
    {
        [Description("Código do Cliente - (Se informado será localizado o cliente pelo código)")]
        CodigoCliente,

        [Description("CPF/CNPJ do Cliente - (Se não informado o código do cliente será utilizado o CPF/CNPJ para localizar o cliente)")]
        CPFCNPJCliente,

        [Description("Inscrição estadual *")]
        Inscricao,

        /// <summary>
        /// The description column asks for a label for the registration, kept apart from the number
        /// held in Inscricao at value 2.
        /// </summary>
        [Description("Descrição (Não informar o número da inscrição neste campo. Informar uma descrição da IE)")]
        Descricao,

        [Description("Endereço *")]
        Endereco,

        [Description("Número *")]
        Numero,

        [Description("Complemento do endereço")]
        Complemento,

        [Description("Bairro *")]
        Bairro,

        [Description("Código IBGE da cidade")]
        CodigoCidadeIBGE,

        /// <summary>
        /// Cidade, value 9, backs up CodigoCidadeIBGE, value 8: per the text, the city name is used
        /// only when no IBGE code was given.
        /// </summary>
        [Description("Nome da cidade (Caso não tenha sido informado o código IBGE será utilizado a cidade para localizar a cidade da IE).")]
        Cidade,

        [Description("CEP *")]
        CEP,

        [Description("Numero CAEPF")]
        NumeroCAEPF,

        [Description("Liminar Funrural")]
        LiminarFunrural,

        /// <summary>
        /// TipoFunrural's cell takes 0 for normal and 1 for judicial. Inativo, last at value 14,
        /// defaults to 0 per its text.
        /// </summary>
        [Description("Tipo Funrural (0: normal, 1: judicial)")]
        TipoFunrural,

        [Description("Inativo (Padrão: 0)")]
        Inativo
    }
}
