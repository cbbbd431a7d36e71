// A bill's link to a store saved with the code the store gave it, beside ExcluirTitulo that removes it.
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosECommerce
{
    public class GravarTitulo
    {
        private DataBaseEntities _db;

        public GravarTitulo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// A link code of 0 adds a new link; any other updates that link's store code. Without
        /// persisteEntidade the change waits for the caller's SaveChanges.
        /// </summary>
        public TAB_FinanceiroTitulosECommerce Gravar(MV_TitulosECommerce mvTituloECommerce, bool persisteEntidade)
        {
            TAB_FinanceiroTitulosECommerce titulo;
            if (mvTituloECommerce.Cod > 0)
            {
                titulo = _db.TAB_FinanceiroTitulosECommerce.Find(mvTituloECommerce.Cod);
                if (titulo == null)
                    throw new RegraDeNegocioException("Título e-commerce não encontrado.");
            }
            else
                titulo = new TAB_FinanceiroTitulosECommerce();

            titulo.CodECommerce = mvTituloECommerce.CodECommerce;
            titulo.CodFinanceiroTitulos = mvTituloECommerce.CodFinanceiroTitulos;
            titulo.CodigoTituloIntegracao = mvTituloECommerce.CodigoTituloIntegracao;

            titulo.Validar(mvTituloECommerce.Cod > 0 ? TipoDeValidacao.Alterar : TipoDeValidacao.Cadastrar, _db);

            if (mvTituloECommerce.Cod > 0)
                _db.Entry(titulo).State = System.Data.Entity.EntityState.Modified;
            else
                _db.TAB_FinanceiroTitulosECommerce.Add(titulo);

            if (persisteEntidade)
                _db.SaveChanges();

            return titulo;
        }
    }
}
