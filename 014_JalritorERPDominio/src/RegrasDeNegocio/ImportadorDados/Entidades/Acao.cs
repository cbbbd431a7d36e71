/*
 * Three import actions with explicit values 0 to 2; ApagarImportar is the default.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades
{
    public enum Acao
    {
        ApagarImportar = 0,
        Importar = 1,
        AtualizarImportar = 2
    }
}
