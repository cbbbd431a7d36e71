using System.Web;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    /// <summary>
    /// This enum is internal to the Auryn integration and is separate from the Sigi TipoLog, which
    /// has the same name.
    /// </summary>
    enum TipoLog
    {
        Produto = 0,
        // The item lines of a pending order look up their product log under this name.
        Padrao = Produto,
        Cliente = 1,
        CampoNovoJSON = 2
    }
}
