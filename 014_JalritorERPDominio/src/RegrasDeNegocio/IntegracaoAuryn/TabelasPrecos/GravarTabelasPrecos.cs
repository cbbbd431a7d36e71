/*
 * Inserts or updates an Auryn price-table mapping and always commits. A positive Cod loads the
 * existing row and switches validation to Atualizar. Zero or a negative Cod builds a new entity
 * validated with Gravar. Both paths copy the price type code and Auryn name, validate, then either
 * mark the entity modified or add it, and save.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos
{
    public class GravarTabelasPrecos
    {

        private DataBaseEntities _db;

        public GravarTabelasPrecos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public TAB_AurynTabelasPrecos Gravar(AurynTabelasPrecos aurynTabelasPrecos)
        {
            try
            {
                var tabelaPreco = new TAB_AurynTabelasPrecos();
                var tipoDeValidacao = TipoDeValidacao.Gravar;

                // Example: Cod 7 loads row 7 and updates it, and Cod 0 creates a new row. A
                // positive Cod that matches no row raises an error asking the user to search
                // again.
                if (aurynTabelasPrecos.Cod > 0)
                {
                    tabelaPreco = _db.TAB_AurynTabelasPrecos.Find(aurynTabelasPrecos.Cod);

                    if (tabelaPreco == null)
                        throw new RegraDeNegocioException("Configuração não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Atualizar;
                }


                tabelaPreco.CodProdutosPrecosTipos = aurynTabelasPrecos.CodProdutosPrecosTipos;
                tabelaPreco.TabelaPrecoAuryn = aurynTabelasPrecos.TabelaPrecoAuryn;

                tabelaPreco.Validar(tipoDeValidacao, _db);

                // Setting the state to Modified marks every property as changed, so the update
                // writes all columns, not only the two copied ones.
                if (aurynTabelasPrecos.Cod > 0)
                    _db.Entry(tabelaPreco).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_AurynTabelasPrecos.Add(tabelaPreco);

                _db.SaveChanges();

                return tabelaPreco;

            }
            catch (RegraDeNegocioException ex)
            {
                // Wraps the validation or not-found error while keeping its message.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }


    }
}
