/*
 * Lists the categories an e-mail can belong to, numbered 1 to 4, each with a Portuguese display
 * label.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoEmail
    {
        [Description("Geral")]
        Geral = 1,
        [Description("Nota Fiscal")]
        NotaFiscal = 2,
        [Description("Comercial")]
        Comercial = 3, 
        [Description("Financeiro")]
        Financeiro = 4
    }
}
