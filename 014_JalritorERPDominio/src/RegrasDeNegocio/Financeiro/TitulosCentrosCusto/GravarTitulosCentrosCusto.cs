/*
 * Saves one cost-centre share of a title, either adding a row or overwriting the row found by Cod.
 * The model's fields are copied onto the entity, which is then validated for insert or edit
 * against the same context. Only a new entity is added to the set, because one returned by Find is
 * already tracked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto
{
    public class GravarTitulosCentrosCusto
    {
        private DataBaseEntities _db;

        public GravarTitulosCentrosCusto(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Cod greater than zero updates that row; otherwise a new row is added. With
        /// persisteEntidade false the change waits for the caller's SaveChanges. Returns the row's Cod.
        /// </summary>
        public int Gravar(MV_TitulosCentrosCusto tituloCentroCusto, bool persisteEntidade = true)
        {
            TAB_FinanceiroTitulosCentrosCusto centroCusto;
            var tipoValidacao = TipoDeValidacao.Incluir;

            // A Cod of zero or less, for example 0 or -1, takes the insert path.
            if (tituloCentroCusto.Cod > 0)
            {
                tipoValidacao = TipoDeValidacao.Editar;
                centroCusto = _db.TAB_FinanceiroTitulosCentrosCusto.Find(tituloCentroCusto.Cod);

                if (centroCusto == null)
                    throw new RegraDeNegocioException("Centro de custo do título não encontrado, não foi possível realizar a atualização.");
            }
            else
            {
                centroCusto = new TAB_FinanceiroTitulosCentrosCusto();
            }

            centroCusto.CodFinanceiroTitulos = tituloCentroCusto.CodFinanceiroTitulos;
            centroCusto.CodCentrosCusto = tituloCentroCusto.CodCentrosCusto;
            centroCusto.CodSubCentrosCusto = tituloCentroCusto.CodSubCentrosCusto;
            centroCusto.Valor = tituloCentroCusto.Valor;

            // Validation runs after the copy, so it checks the new values; if it throws, a new row
            // has not been added to the set yet.
            centroCusto.Validar(tipoValidacao, _db);

            if (tipoValidacao == TipoDeValidacao.Incluir)
                _db.TAB_FinanceiroTitulosCentrosCusto.Add(centroCusto);

            if (persisteEntidade)
                _db.SaveChanges();

            // With persisteEntidade false, a new row has not been saved, so the Cod written back
            // and returned can still be 0.
            tituloCentroCusto.Cod = centroCusto.Cod;
            return centroCusto.Cod;
        }
    }
}
