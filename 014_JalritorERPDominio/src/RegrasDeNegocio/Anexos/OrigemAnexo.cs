/*
 * Four members numbered 1 to 4; no member has value 0.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos
{
    public enum OrigemAnexo
    {
        Atividades_Texto = 1,
        AtividadesTipos_Texto = 2,
        Biblioteca_Texto = 3,
        Biblioteca_Anexo = 4
    }
}
