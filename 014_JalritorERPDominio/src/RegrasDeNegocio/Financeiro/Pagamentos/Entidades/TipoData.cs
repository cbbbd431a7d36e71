/*
 * Chooses issue date or due date; implicit values are 0 and 1.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades
{
    public enum TipoData
    {
        DataEmissao, DataVencimento
    }

}
