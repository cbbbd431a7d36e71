/*
 * Maps an e-commerce product to an external catalog code and blocks the same
 * CodigoCatalogoIntegracao from being linked twice. Validar stores the type and context for the
 * base validation. Insert and update query _db for other rows with the same code and add an
 * inconformidade bound to that property. Cancel and delete check nothing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosECommerceCatalogos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // On insert, any existing row with this catalog code is a conflict, since this row is
            // not stored yet.
            if (_db.TAB_ProdutosECommerceCatalogos.Where(x => x.CodigoCatalogoIntegracao == CodigoCatalogoIntegracao).Any()) _inconformidades.Add(new RegraInvalida("Catálogo já integrado com o sistema", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosECommerceCatalogos>(x => x.CodigoCatalogoIntegracao)));
        }

        protected override void ValidarAoAtualizar()
        {
            // On update the row's own Cod is excluded, so saving without changing the code passes,
            // while another row holding the same code still fails.
            if (_db.TAB_ProdutosECommerceCatalogos.Where(x => x.CodigoCatalogoIntegracao == CodigoCatalogoIntegracao && x.Cod != Cod).Any()) _inconformidades.Add(new RegraInvalida("Catálogo já integrado com o sistema", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosECommerceCatalogos>(x => x.CodigoCatalogoIntegracao)));
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        public int Cod { get; set; }
        public int CodProdutosECommerce { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
        public string CodigoCatalogoIntegracao { get; set; }

        public virtual TAB_ProdutosECommerce TAB_ProdutosECommerce { get; set; }
    }
}
