/*
 * Tells which side a document update targets: the ERP (0) or the e-commerce store (1). The value
 * is stored as a byte.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAtualizacaoDocumento : byte
    {
        [Description("Atualizar ERP360")]
        AtualizarERP = 0,

        [Description("Atualizar E-commerce")]
        AtualizarECommerce = 1,
    }
}
