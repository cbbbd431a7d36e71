/*
 * Lists the product fields a maintenance can target, each with a display Description; values are
 * set explicitly and not in declaration order, so a field is identified by its number, not its
 * position.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.Util;
using System.ComponentModel;
using static AtualizacaoDataBase.Enumerados.ModuloMenuEnum;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Manutencoes
{
    public enum Campos
    {
        /// <summary>
        /// Ativo is listed first but holds 11, so changing a number would change which field an
        /// existing integer maps to.
        /// </summary>
        [Description("Ativo")]
        Ativo = 11,
        [Description("Categoria Fiscal")]
        CategoriaFiscal = 1,
        [Description("Categoria")]
        Categoria = 2,
        [Description("Grupo Similaridade")]
        GrupoSimilaridade = 3,
        [Description("Grupo")]
        Grupo = 4,
        [Description("Marca")]
        Marca = 5,
        [Description("NCM")]
        NCM = 12,
        [Description("UN Venda")]
        UnidadeVenda = 6,
        [Description("UN Compra")]
        UnidadeCompra = 7,
        [Description("Peso Bruto")]
        PesoBruto = 8,
        [Description("Peso Líquido")]
        PesoLiquido = 9,
        [Description("Venda Fracionada")]
        VendaFracionada = 10,
        [Description("Certificado Inmetro")]
        CertificadoInmetro = 13,
        [Description("Validade Certificado Inmetro")]
        ValidadeCertificadoInmetro = 14,
        /// <summary>
        /// Only member with a ModulosHelper attribute, which names the ImportacaoDocumentoEntrada
        /// menu module; the static using at the top lets ModuloMenu be written unqualified.
        /// </summary>
        [Description("Aliquota II")]
        [ModulosHelper(ModuloMenu.ImportacaoDocumentoEntrada)]
        AliquotaImpostoImportacao = 15
    }
}
