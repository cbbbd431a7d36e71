namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques.Entidades
{
    /// <summary>
    /// View model for a highlight; Cod 0 means one not yet saved.
    /// </summary>
    public class MV_EcommerceDestaques
    {
        /// <summary>
        /// Cod Destaque
        /// </summary>
        public int Cod { get; set; }
        /// <summary>
        /// Descrição Destaque
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Cod Ecommerce Destaque
        /// </summary>
        public int CodEcommerce { get; set; }
    }
}
