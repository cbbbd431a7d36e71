/*
 * Numeric identifiers for applications. Values are assigned explicitly and do not follow
 * declaration order.
 */
namespace Jalritor.Util.AppPortal
{
    public enum Aplicativo
    {
        _ERP = 1,
        _Smurf = 11,
        _ERP_NFCe = 13,
        _1Clic = 15,
        _1Clic_PDV = 17,
        _LMS = 16,
        _ServerPrint = 18,
        _AppPortal = 19,
        _Jalritor_Site = 20,
        _Jalritor_ERP_Importador = 22,
        _Jalritor_ERP_Mobile = 23,
        _Gerenciador_Comunicacao_Web = 24,
        _PortalCliente = 27
    }
}
