/*
 * Holds the filter for the category query and its result rows. The filter picks the store and
 * whether product-group categories are listed; each row gives one category's parent, level and
 * position.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias.Entidades
{
    public class MV_FiltroECommerceCategorias
    {
        public int CodECommerce { get; set; }
        public bool ProdutosGruposECommerce { get; set; }

        public MV_FiltroECommerceCategorias() { }
    }

    public class MV_EcommerceCategorias
    {
        public int Cod { get; set; }
        public int? CodCategoriaPai { get; set; }
        public int CodECommerce { get; set; }
        /// <summary>
        /// ConsultarCategorias leaves CategoriaPai, Editar and Marcado at their default values.
        /// </summary>
        public string CategoriaPai { get; set; }
        public string Descricao { get; set; }
        public string Nivel { get; set; }
        public int NivelPosicao { get; set; }
        public bool Editar { get; set; }
        public bool Marcado { get; set; }
        public MV_EcommerceCategorias() { }
       
    }
}
