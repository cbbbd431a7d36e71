/*
 * Says where a file attached to an invoice came from. Unlike most enums here, its members carry no
 * Description label.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum OrigemArquivosNotas
    {
        CanhotosDuplicatas = 1,
        EntradaFornecedor = 2,
        NotasDetalhes = 3,
    }
}
