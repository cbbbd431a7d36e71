/*
 * Names the document a signature belongs to: the receipt stub, the duplicate, or the prescription.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum NotasAssinaturasDocumento
    {
        [Description("Canhoto")]
        Canhoto = 1,
        [Description("Duplicata")]
        Duplicata = 2,
        [Description("Receituário")]
        Receituario = 3,
    }
}
