/*
 * Reads e-commerce categories. It loads one category as a view model, including its parent's
 * description, and computes the next code for the table through the generic repository.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias
{
    using Repositorio;
    using Repositorio.ModelERP;
    using System.Linq;
    using System.Linq.Expressions;
    using Util.UI.Mensagens.Exception;

    public class PesquisarCategorias
    {
        private DataBaseEntities _db;

        public PesquisarCategorias(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public Entidades.MV_EcommerceCategorias Pesquisar(int codCategorias)
        {
            // Single query: the parent's description comes from a correlated subquery and is null
            // when no parent row matches.
            var query = from ec in _db.TAB_EcommerceCategorias
                        where ec.Cod == codCategorias
                        select new Entidades.MV_EcommerceCategorias
                        {
                            Cod = ec.Cod,
                            CodCategoriaPai = ec.CodCategoriaPai,
                            CategoriaPai = _db.TAB_EcommerceCategorias.Where(ecp => ecp.Cod == ec.CodCategoriaPai).Select(ecp => ecp.Descricao).FirstOrDefault(),
                            CodECommerce = ec.CodECommerce,
                            Descricao = ec.Descricao,
                            Nivel = ec.Nivel,
                            NivelPosicao = ec.NivelPosicao
                        };

            var entity = query.FirstOrDefault();

            // A missing code raises a business-rule error instead of returning null.
            if (entity == null)
                throw new RegraDeNegocioException(string.Format("Categoria [{0}] não encontrada!", codCategorias));

            return entity;
        }

        public int RetornaProximoCodigoTabela()
        {
            // The repository is bound to this same context, and GetNext receives Cod as the key
            // selector.
            var proximoCodigo = new RepositorioEF<TAB_EcommerceCategorias>
            {
                Context = _db
            }.GetNext(x => x.Cod);

            return proximoCodigo;
        }
    }
}
