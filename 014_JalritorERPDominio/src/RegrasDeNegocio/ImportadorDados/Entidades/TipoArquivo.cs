/*
 * Names the kinds of file the data importer distinguishes: customers with their state
 * registrations and bank details, products and their Grades, financial titles, and stock with
 * costs. Values are implicit, so Clientes is 0 and EstoquesECustos is 6.
 */
#region

using System.ComponentModel;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades
{
    public enum TipoArquivo
    {
        [Description("Arquivo contendo os clientes.")]
        Clientes,
        [Description("Arquivo contendo as inscrições estaduais dos clientes.")]
        ClientesInscricoes,
        [Description("Arquivo contendo os dados bancários dos clientes.")]
        ClientesDadosBancarios,
        [Description("Arquivo contendo os produtos.")]
        Produtos,
        [Description("Arquivo contendo as grades dos produtos.")]
        Grades,
        [Description("Arquivo contendo os títulos.")]
        FinanceiroTitulos,
        [Description("Arquivo contendo os estoques e custos dos produtos.")]
        EstoquesECustos
    }
}
