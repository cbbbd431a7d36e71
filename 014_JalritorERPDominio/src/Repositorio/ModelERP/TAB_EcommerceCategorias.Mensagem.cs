// Members of TAB_EcommerceCategorias that the store's category tree reads (RegrasDeNegocio/ECommerce/Categorias);
// the map leaves the columns to EF's conventions (a column of the same name).
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_EcommerceCategorias
    {
        /// <summary>
        /// Path of the category in the tree: the parent's path followed by the category's own code and a dot,
        /// so a category's descendants are those whose path starts with its own.
        /// </summary>
        public string Nivel { get; set; }

        /// <summary>
        /// Depth of the category in the tree, 1 for a root category.
        /// </summary>
        public int NivelPosicao { get; set; }

        /// <summary>
        /// Sets Nivel and NivelPosicao from the parent category, read through the context given to Validar.
        /// Runs after the category is saved, since its own code is part of the path.
        /// </summary>
        public void AjustaNivel()
        {
            var pai = CodCategoriaPai == null ? null : _db.TAB_EcommerceCategorias.Where(c => c.Cod == CodCategoriaPai)
                                                                                  .Select(c => new { c.Nivel, c.NivelPosicao })
                                                                                  .FirstOrDefault();

            Nivel = (pai?.Nivel ?? string.Empty) + Cod + ".";
            NivelPosicao = (pai?.NivelPosicao ?? 0) + 1;
        }
    }
}
