/*
 * Adds one link between a PIS/COFINS rule and a product fiscal category. It creates the row,
 * points it at the rule through either the rule object or its key, copies the category key,
 * validates for insertion, adds it to the context and optionally saves. Business-rule exceptions
 * are rethrown as new RegraDeNegocioException instances with the same message and the original as
 * inner exception.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal
{
    public class GravarRegrasPisCofinsProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        public GravarRegrasPisCofinsProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasPisCofinsProdutosCategoriaFiscal Gravar(MV_ProdutosCategoriaFiscalRegrasPisCofins
                                                            mvProdutosCategoriaFiscalRegrasPisCofins,
                                                                                  bool persisteEntidade)
        {
            try
            {
                var TAB_RegrasPisCofinsProdutosCategoriaFiscal = new TAB_RegrasPisCofinsProdutosCategoriaFiscal();
                var tipoValidacao = TipoDeValidacao.Adicionar;

                // A rule object takes precedence over CodRegrasPisCofins. Linking the object lets
                // the framework set the foreign key during a joint save, even when the rule has no
                // key yet.
                if (mvProdutosCategoriaFiscalRegrasPisCofins.TAB_RegrasPisCofins != null)
                    TAB_RegrasPisCofinsProdutosCategoriaFiscal.TAB_RegrasPisCofins = mvProdutosCategoriaFiscalRegrasPisCofins.TAB_RegrasPisCofins;
                else
                    TAB_RegrasPisCofinsProdutosCategoriaFiscal.CodRegrasPisCofins = mvProdutosCategoriaFiscalRegrasPisCofins.CodRegrasPisCofins;

                // Only the category key is copied. The view model's Descricao is not stored.
                TAB_RegrasPisCofinsProdutosCategoriaFiscal.CodProdutosCategoriaFiscal = mvProdutosCategoriaFiscalRegrasPisCofins.CodProdutosCategoriaFiscal;
                // Validation runs before Add, so a row that fails validation is never added to the
                // context.
                TAB_RegrasPisCofinsProdutosCategoriaFiscal.Validar(tipoValidacao, _db);

                _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Add(TAB_RegrasPisCofinsProdutosCategoriaFiscal);

                // With persisteEntidade false, the caller must call SaveChanges on the same
                // context for the row to be inserted.
                if (persisteEntidade)
                    _db.SaveChanges();

                // The row's generated key is available only after a save has run.
                return TAB_RegrasPisCofinsProdutosCategoriaFiscal;
            }
            catch (RegraDeNegocioException e)
            {
                // Only RegraDeNegocioException is rewrapped. Every other exception propagates
                // unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
