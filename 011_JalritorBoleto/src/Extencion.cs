/*
 * File extensions an MV_Arquivo can carry; the remittance builders shown set REM.
 */
namespace Jalritor.Boleto
{
    public enum Extencion
    {
        CRM,
        REM,
        TXT,
        CSV
    }
}
