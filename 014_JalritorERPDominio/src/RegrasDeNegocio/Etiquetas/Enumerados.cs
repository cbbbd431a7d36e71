/*
 * Holds six field catalogs, each an enum whose members pair a fixed integer with display text in a
 * System.ComponentModel Description attribute. The LogoEmpresa and Imagem members of each enum
 * also carry the PermiteImagem marker declared here. Code that lists or shows these fields can
 * read both attributes by reflection: Description gives the text and PermiteImagem separates image
 * fields from text ones. Every value is set by hand, so a field is identified by its number, not
 * its position, and the same name can have different numbers in different enums.
 */
using System;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Etiquetas
{
    /// <summary>
    /// Serves only as a container: the attribute and all six enums are nested in it, so outside
    /// code names them as Enumerados.Campo_OrdemServico and the like, or imports them with using
    /// static.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// Marks an enum member whose field holds an image rather than text. It declares no
        /// AttributeUsage, so the language defaults apply: any target, at most once per target.
        /// Because the class name lacks the Attribute suffix, it is written in full as
        /// [PermiteImagem(true)].
        /// </summary>
        public class PermiteImagem : Attribute
        {
            /// <summary>
            /// The flag is fixed here and has no setter. Every use in these enums passes true, and
            /// members that allow no image lack the attribute instead of passing false, so a caller
            /// must treat a missing attribute as the negative case.
            /// </summary>
            public PermiteImagem(bool permiteImagem)
            {
                _PermiteImagem = permiteImagem;
            }

            public bool _PermiteImagem { get; }
        }

        /// <summary>
        /// Fields covering the company, the product and its lot data (cultivar, species, category,
        /// germination, purity) and a laboratory's address and registration. Values run from 1 to
        /// 41 with no gap and no repeat, but declaration order differs from numeric order.
        /// Enum.GetValues sorts by value, so in such a listing LogoEmpresa (38) follows
        /// RenasemLaboratorio (37), not RenasemEmpresa (13) where it is declared.
        /// </summary>
        public enum Campo_LoteSemente
        {
            [Description("Razão Social da Empresa")]
            RazaoSocialEmpresa = 1,
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 2,
            [Description("Abreviatura da Empresa")]
            AbreviaturaEmpresa = 3,
            [Description("Endereço da Empresa")]
            EnderecoEmpresa = 4,
            [Description("Número Endereço da Empresa")]
            NumeroEnderecoEmpresa = 5,
            [Description("Bairro da Empresa")]
            BairroEmpresa = 6,
            [Description("Cidade da Empresa")]
            CidadeEmpresa = 7,
            [Description("UF da Empresa")]
            UFEmpresa = 8,
            [Description("CEP da Empresa")]
            CEPEmpresa = 9,
            [Description("CNPJ da Empresa")]
            CNPJEmpresa = 10,
            [Description("IE da Empresa")]
            IEEmpresa = 11,
            [Description("Telefone da Empresa")]
            TelefoneEmpresa = 12,
            [Description("Renasem da Empresa")]
            RenasemEmpresa = 13,
            /// <summary>
            /// This is one of two image-capable members here, with Imagem (40). Each enum in this
            /// class marks exactly these two names with PermiteImagem.
            /// </summary>
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 38,
            [Description("Descrição do Produto")]
            DescricaoProduto = 14,
            [Description("Descrição Reduzida  do Produto")]
            DescricaoReduzidaProduto = 15,
            [Description("Cultivar")]
            Cultivar = 16,
            [Description("Espécie")]
            Especie = 17,
            [Description("Lote")]
            Lote = 18,
            [Description("Categoria Lote")]
            CategoriaLote = 19,
            [Description("Safra")]
            Safra = 20,
            [Description("Peneira")]
            Peneira = 21,
            [Description("Sementes Puras")]
            SementesPuras = 22,
            [Description("Germinação")]
            Germinacao = 23,
            [Description("Validade Teste Germinação")]
            ValidadeTesteGerminacao = 24,
            [Description("Peso Líquido Embalagem")]
            PesoLiquidoEmbalagem = 25,
            [Description("Peso Mil Sementes")]
            PesoMilSementes = 26,
            /// <summary>
            /// CampoPersonalizado and Linha appear in every enum here under different numbers: 27
            /// and 41 in this one, 11 and 15 in Campo_OrdemServico.
            /// </summary>
            [Description("CampoPersonalizado ")]
            CampoPersonalizado = 27,
            [Description("Url Portal")]
            UrlPortal = 28,
            [Description("Nome do laboratório")]
            NomeLaboratorio = 29,
            [Description("Endereço do Laboratório")]
            EnderecoLaboratorio = 30,
            [Description("Número Endereço do Laboratório")]
            NumeroEnderecoLaboratorio = 31,
            [Description("Bairro do Laboratório")]
            BairroLaboratorio = 32,
            [Description("Cidade do Laboratório")]
            CidadeLaboratorio = 33,
            [Description("UF do Laboratório")]
            UFLaboratorio = 34,
            [Description("CEP do Laboratório")]
            CEPLaboratorio = 35,
            [Description("CNPJ do Laboratório")]
            CNPJLaboratorio = 36,
            [Description("Renasem do Laboratório")]
            RenasemLaboratorio = 37,
            [Description("Observação Tratamento")]
            ObservacaoTratamento = 39,
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 40,
            [Description("Linha")]
            Linha = 41,
        }

        /// <summary>
        /// Fields for a service order: company, order and control numbers, employee, client,
        /// object, opening and forecast dates, problem and notes. Values run from 1 to 15 with none
        /// missing. The same integer means different things across enums: 13 here is LogoEmpresa,
        /// while in Campo_LoteSemente it is RenasemEmpresa, so a number only means something
        /// together with its enum.
        /// </summary>
        public enum Campo_OrdemServico
        {
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 1,
            /// <summary>
            /// Declared second but numbered 13, so by value it sorts after CodigoCliente (12) and
            /// right before Imagem (14).
            /// </summary>
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 13,
            [Description("Numero Ordem Serviço")]
            Numero = 2,
            [Description("Numero Controle")]
            NumeroControle = 3,
            [Description("Descrição Funcionário")]
            DescricaoFuncionario = 4,
            [Description("Descrição Cliente")]
            DescricaoCliente = 5,
            [Description("Código do Cliente")]
            CodigoCliente = 12,
            [Description("Objeto")]
            Objeto = 6,
            [Description("Data de Abertura")]
            DataAbertura = 7,
            [Description("Data de Previsão")]
            DataPrevisao = 8,
            [Description("Problema")]
            Problema = 9,
            [Description("Observacao")]
            Observacao = 10,
            [Description("Personalizado")]
            CampoPersonalizado = 11,
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 14,
            [Description("Linha")]
            Linha = 15
        }

        /// <summary>
        /// Fields tied to an invoice: company and client data, number, series, access ID,
        /// authorization protocol, issue date and time, operation type, total, volume and carrier.
        /// Values cover 1 to 39 with no gap or repeat, though the members are grouped by subject,
        /// not number; the company address block, for example, uses 17 and 20 to 24.
        /// </summary>
        public enum Campo_PorNota
        {
            [Description("Razão Social da Empresa")]
            RazaoSocialEmpresa = 1,
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 2,
            [Description("Abreviatura da Empresa")]
            AbreviaturaEmpresa = 3,
            [Description("CNPJ da Empresa")]
            CNPJEmpresa = 4,
            [Description("Cidade da Empresa")]
            CidadeEmpresa = 17,
            [Description("UF da Empresa")]
            UFEmpresa = 20,
            [Description("Endereço da Empresa")]
            EnderecoEmpresa = 21,
            [Description("Número Endereço da Empresa")]
            NumeroEnderecoEmpresa = 22,
            [Description("Bairro da Empresa")]
            BairroEmpresa = 23,
            [Description("CEP da Empresa")]
            CEPEmpresa = 24,
            [Description("Telefone da Empresa")]
            TelefoneEmpresa = 18,
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 26,
            [Description("Inscrição Estadual da Empresa")]
            IEEmpresa = 34,
            [Description("Cliente")]
            Cliente = 5,
            [Description("Código do Cliente")]
            CodigoCliente = 25,
            [Description("CPF/CNPJ do Cliente")]
            CPFCNPJCliente = 19,
            [Description("Endereço do Cliente")]
            EnderecoCliente = 10,
            [Description("Número Endereço do Cliente")]
            NumeroEnderecoCliente = 11,
            [Description("Endereço Complemento do Cliente")]
            EnderecoComplementoCliente = 12,
            [Description("Bairro do Cliente")]
            BairroCliente = 13,
            [Description("CEP do Cliente")]
            CEPCliente = 14,
            [Description("Cidade do Cliente")]
            CidadeCliente = 6,
            [Description("UF do Cliente")]
            UFCliente = 7,
            [Description("Telefone do Cliente")]
            TelefoneCliente = 36,
            [Description("Inscrição Estadual do Cliente")]
            IECliente = 35,
            [Description("Número da Nota")]
            NumeroNota = 8,
            [Description("Volume")]
            Volume = 9,
            [Description("Transportador")]
            Transportador = 16,
            [Description("ID da NFe")]
            IDNFe = 27,
            [Description("Protocolo de Autorização da Nota")]
            ProtocoloAutorizacaoNota = 28,
            [Description("Série da Nota")]
            SerieNota = 29,
            [Description("Data de Emissão da Nota")]
            DataEmissaoNota = 30,
            [Description("Hora de Emissão da Nota")]
            HoraEmissaoNota = 31,
            [Description("Tipo de Operação da Nota")]
            TipoOperacaoNota = 32,
            [Description("Valor Total da Nota")]
            ValorTotalNota = 33,
            [Description("Personalizado")]
            CampoPersonalizado = 15,
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 37,
            [Description("Linha")]
            Linha = 38,
            /// <summary>
            /// At value 39 this closes the range. Of the six enums, only this one and
            /// Campo_PorProdutoNota (46) declare a ComandoSQL member.
            /// </summary>
            [Description("Comando SQL")]
            ComandoSQL = 39
        }

        /// <summary>
        /// Fields for one product within an invoice: identity and barcode variants, unit, coded
        /// cost and price, lot, grade, notes, dimensions and weights, company, stock location,
        /// client, invoice number and date, volumes, carrier and totals. Unlike the three enums
        /// above, its values are not contiguous: 36 to 38 are unused and the highest is 46. A loop
        /// from 1 to the maximum, or a cast from an arbitrary integer, can therefore yield values
        /// with no member and no Description.
        /// </summary>
        public enum Campo_PorProdutoNota
        {
            [Description("Código do Produto")]
            CodigoProduto = 1,
            [Description("Descrição do Produto")]
            DescricaoProduto = 2,
            [Description("Descrição Reduzida")]
            DescricaoReduzida = 21,
            [Description("Marca do Produto")]
            Marca = 3,
            [Description("Referência do Produto")]
            Referencia = 4,
            [Description("Código de Barras")]
            CodigoBarras = 5,
            [Description("Código de Barras - EAN13")]
            CodigoBarrasEAN13 = 24,
            [Description("Código de Barras - EAN14")]
            CodigoBarrasEAN14 = 25,
            [Description("Código de Barras - Interno")]
            CodigoBarrasInterno = 26,
            [Description("Código de Barras Personalizado")]
            CodigoBarrasPersonalizado = 20,
            [Description("Unidade de Venda do Produto")]
            UnidadeVendaProduto = 6,
            [Description("Custo Codificado")]
            CustoCodificado = 18,
            [Description("Custo Médio Codificado")]
            CustoMedioCodificado = 19,
            /// <summary>
            /// C# permits the non-ASCII letter in Preço and PreçoCodificado. Enum.ToString and
            /// Enum.Parse use this exact spelling, so parsing "Preco" fails.
            /// </summary>
            [Description("Preço")]
            Preço = 7,
            [Description("Preço Codificado")]
            PreçoCodificado = 39,
            [Description("Lote")]
            Lote = 27,
            [Description("Grade")]
            Grade = 28,
            [Description("Observações")]
            Observacoes = 29,
            [Description("Largura")]
            Largura = 30,
            [Description("Altura")]
            Altura = 31,
            [Description("Comprimento")]
            Comprimento = 32,
            [Description("Peso Líquido")]
            PesoLiquido = 33,
            [Description("Peso Bruto")]
            PesoBruto = 34,
            [Description("Razão Social da Empresa")]
            RazaoSocialEmpresa = 8,
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 9,
            [Description("Abreviatura da Empresa")]
            AbreviaturaEmpresa = 10,
            [Description("CNPJ da Empresa")]
            CNPJEmpresa = 11,
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 35,
            [Description("Local do Estoque")]
            LocalEstoque = 12,
            [Description("Cliente")]
            Cliente = 13,
            [Description("Código do Cliente")]
            CodigoCliente = 23,
            [Description("Cidade do Cliente")]
            CidadeCliente = 14,
            [Description("UF do Cliente")]
            UFCliente = 15,
            /// <summary>
            /// This enum shares most numbers with Campo_PorProdutoPedido, but not all: 16 is
            /// NumeroNota here and Numero there, and 17 is QuantidadeVolumes here and
            /// CodigoBarrasPersonalizado there. A value cast from one of these enums to the other
            /// therefore changes field.
            /// </summary>
            [Description("Número da Nota")]
            NumeroNota = 16,
            /// <summary>
            /// Although declared between 16 and 17, this member takes 45. A new member needs a
            /// number not yet used here, because C# silently accepts a repeated value and turns the
            /// two names into aliases whose ToString can return either one.
            /// </summary>
            [Description("Data de Emissão da Nota")]
            DataEmissaoNota = 45,
            [Description("Quantidade de Volumes")]
            QuantidadeVolumes = 17,
            [Description("Personalizado")]
            CampoPersonalizado = 22,
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 40,
            [Description("Linha")]
            Linha = 41,
            [Description("Descrição do Transportador")]
            DescricaoTransportador = 42,
            [Description("Qtd. Total de Itens")]
            QuantidadeTotalItens = 43,
            [Description("Qtd. Total do Produto")]
            QuantidadeTotalProduto = 44,
            [Description("Comando SQL")]
            ComandoSQL = 46
        }

        /// <summary>
        /// Fields for one product within an order: the same product and company fields as the
        /// invoice variant, with order number and date in place of invoice data, and without costs,
        /// carrier or volumes. Values run from 1 to 41 with 36 to 38 unused.
        /// </summary>
        public enum Campo_PorProdutoPedido
        {
            [Description("Código do Produto")]
            CodigoProduto = 1,
            [Description("Descrição do Produto")]
            DescricaoProduto = 2,
            [Description("Marca do Produto")]
            Marca = 3,
            [Description("Referência do Produto")]
            Referencia = 4,
            [Description("Código de Barras")]
            CodigoBarras = 5,
            [Description("Código de Barras - EAN13")]
            CodigoBarrasEAN13 = 24,
            [Description("Código de Barras - EAN14")]
            CodigoBarrasEAN14 = 25,
            [Description("Código de Barras - Interno")]
            CodigoBarrasInterno = 26,
            [Description("Código de Barras Personalizado")]
            CodigoBarrasPersonalizado = 17,
            [Description("Unidade de Venda do Produto")]
            UnidadeVendaProduto = 6,
            [Description("Preço")]
            Preço = 7,
            [Description("Preço Codificado")]
            PreçoCodificado = 39,
            [Description("Lote")]
            Lote = 27,
            [Description("Grade")]
            Grade = 28,
            [Description("Observações")]
            Observacoes = 29,
            [Description("Largura")]
            Largura = 30,
            [Description("Altura")]
            Altura = 31,
            [Description("Comprimento")]
            Comprimento = 32,
            [Description("Peso Líquido")]
            PesoLiquido = 33,
            [Description("Peso Bruto")]
            PesoBruto = 34,
            [Description("Razão Social da Empresa")]
            RazaoSocialEmpresa = 8,
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 9,
            [Description("Abreviatura da Empresa")]
            AbreviaturaEmpresa = 10,
            [Description("CNPJ da Empresa")]
            CNPJEmpresa = 11,
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 35,
            [Description("Local do Estoque")]
            LocalEstoque = 12,
            [Description("Cliente")]
            Cliente = 13,
            [Description("Código do Cliente")]
            CodigoCliente = 23,
            [Description("Cidade do Cliente")]
            CidadeCliente = 14,
            [Description("UF do Cliente")]
            UFCliente = 15,
            /// <summary>
            /// Numero (16) and Data (20) carry the order's number and date. Their names differ from
            /// NumeroNota and DataEmissaoNota in the invoice variant, so a switch on member names
            /// cannot serve both enums.
            /// </summary>
            [Description("Numero Pedido")]
            Numero = 16,
            [Description("Qtd. Total do Produto")]
            QuantidadeTotalProduto = 18,
            [Description("Qtd. Total de Itens")]
            QuantidadeTotalItens = 19,
            [Description("Data do Pedido")]
            Data = 20,
            [Description("Descrição Reduzida")]
            DescricaoReduzida = 21,
            [Description("Personalizado")]
            CampoPersonalizado = 22,
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 40,
            [Description("Linha")]
            Linha = 41
        }

        /// <summary>
        /// Fields for a product in stock: identity, barcodes, unit, coded cost and price, grade,
        /// location, notes, dimensions, package volume, weights, lot with manufacture and expiry
        /// dates, and company data, with no client or document fields. Values run from 1 to 39 with
        /// 35 to 38 unused. Here LogoEmpresa and Imagem are adjacent at 32 and 33.
        /// </summary>
        public enum Campo_ProdutoEstoque
        {
            [Description("Código do Produto")]
            CodigoProduto = 1,
            [Description("Descrição do Produto")]
            DescricaoProduto = 2,
            [Description("Descrição Reduzida")]
            DescricaoReduzida = 17,
            [Description("Marca do Produto")]
            Marca = 3,
            [Description("Referência do Produto")]
            Referencia = 4,
            [Description("Código de Barras")]
            CodigoBarras = 5,
            [Description("Código de Barras - EAN13")]
            CodigoBarrasEAN13 = 20,
            [Description("Código de Barras - EAN14")]
            CodigoBarrasEAN14 = 21,
            [Description("Código de Barras - Interno")]
            CodigoBarrasInterno = 25,
            [Description("Código de Barras Personalizado")]
            CodigoBarrasPersonalizado = 15,
            [Description("Unidade de Venda do Produto")]
            UnidadeVendaProduto = 6,
            [Description("Custo Codificado")]
            CustoCodificado = 13,
            [Description("Custo Médio Codificado")]
            CustoMedioCodificado = 14,
            [Description("Preço")]
            Preço = 7,
            [Description("Preço Codificado")]
            PreçoCodificado = 39,
            [Description("Grade do Produto")]
            Grade = 16,
            [Description("Local do Estoque")]
            LocalEstoque = 12,
            [Description("Observações")]
            Observacoes = 26,
            [Description("Largura")]
            Largura = 27,
            [Description("Altura")]
            Altura = 28,
            [Description("Comprimento")]
            Comprimento = 29,
            [Description("Volume da Embalagem")]
            VolumeEmbalagem = 19,
            [Description("Peso Líquido")]
            PesoLiquido = 30,
            [Description("Peso Bruto")]
            PesoBruto = 31,
            [Description("Lote")]
            Lote = 22,
            [Description("Data de Fabricação")]
            DataFabricacao = 23,
            [Description("Data de Vencimento")]
            DataVencimento = 24,
            [Description("Razão Social da Empresa")]
            RazaoSocialEmpresa = 8,
            [Description("Descrição da Empresa")]
            DescricaoEmpresa = 9,
            [Description("Abreviatura da Empresa")]
            AbreviaturaEmpresa = 10,
            [Description("CNPJ da Empresa")]
            CNPJEmpresa = 11,
            [Description("Logo da Empresa")]
            [PermiteImagem(true)]
            LogoEmpresa = 32,
            [Description("Personalizado")]
            CampoPersonalizado = 18,
            /// <summary>
            /// PreçoCodificado keeps 39 in all three product enums. Above 34, it is the only field
            /// number those three share.
            /// </summary>
            [Description("Imagem")]
            [PermiteImagem(true)]
            Imagem = 33,
            [Description("Linha")]
            Linha = 34
        }
    }
}
