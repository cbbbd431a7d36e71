using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// An external code of a product grid cell as the mobile app reads it.
    /// </summary>
    public class ProdutosGradeTipoCodigosExterno
    {
        public int Cod { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public string CodigoExterno { get; set; }
    }
}
