/*
 * Types documents. Besides Nenhum (0) it has PreVenda (1), which ModulosHelper ties to the
 * PreVendas module.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;
    using AtualizacaoDataBase.Enumerados;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;

    public enum TipoDocumento
    {
        Nenhum = 0,
        [Description("Pré-Venda")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.PreVendas)]
        PreVenda = 1,
    }
}
