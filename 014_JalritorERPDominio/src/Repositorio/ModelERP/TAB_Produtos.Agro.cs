// Members of TAB_Produtos that the prescription portal import (RegrasDeNegocio/IntegracaoAgrotoxicosPortal)
// writes for a pesticide product; the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Produtos
    {
        public bool? Receituario { get; set; }
        public bool? IntegrarLivroReceitaSiga { get; set; }
        /// <summary>Ministry (MAPA) registration number.</summary>
        public string RegistroMinisterio { get; set; }
        public int? TipoImpressaoTermoDefensivo { get; set; }
    }
}
