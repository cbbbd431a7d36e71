/*
 * Creates a new rule-to-price-type link from the view model and always inserts it. It picks the
 * parent either by navigation entity or by key, sets the price type, validates for insertion, adds
 * the row to the context and optionally saves. The entity is returned so the caller can keep
 * working with it after commit.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos
{
    public class GravarRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
    {
        Repositorio.DataBaseEntities _db;


        public GravarRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos Gravar(MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos mvRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos entRegrasTabelasPrecoProdutosPrecosTipos = new TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos();

                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;

                // A parent entity in the model is attached through the navigation, so Entity
                // Framework fills the foreign key on save, even when the rule has no key yet.
                // Otherwise the plain key is used as given.
                if (mvRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.TAB_RegrasAtribuicaoTabelasPreco != null)
                    entRegrasTabelasPrecoProdutosPrecosTipos.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    entRegrasTabelasPrecoProdutosPrecosTipos.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.CodRegrasAtribuicaoTabelasPreco;

                entRegrasTabelasPrecoProdutosPrecosTipos.CodProdutosPrecosTipos = mvRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.CodProdutosPrecosTipos;

                // Validation runs before Add, so a rejected link never enters the context.
                entRegrasTabelasPrecoProdutosPrecosTipos.Validar(tipoValidacao, _db);

                _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Add(entRegrasTabelasPrecoProdutosPrecosTipos);
                // With persisteEntidade false, the row stays pending in _db until the caller calls
                // SaveChanges on that context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return entRegrasTabelasPrecoProdutosPrecosTipos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped, keeping the message and the
                // original as inner exception. Other failures, such as those from SaveChanges,
                // propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
