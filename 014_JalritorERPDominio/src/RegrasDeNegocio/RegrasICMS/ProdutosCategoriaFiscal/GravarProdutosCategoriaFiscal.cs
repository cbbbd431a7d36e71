/*
 * Adds one fiscal category link to an ICMS rule from an MV_ProdutosCategoriaFiscal, running
 * validation before the record enters the context and saving only if asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal
{
    public class GravarProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        public GravarProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            _db = db == null ? new DataBaseEntities() : db;
        }

        /// <summary>
        /// Unlike the NCM writer, persisteEntidade defaults to true here, so a call without it
        /// saves immediately.
        /// </summary>
        public TAB_RegrasICMSProdutosCategoriaFiscal Gravar(MV_ProdutosCategoriaFiscal produtosCategoriaFiscal,
            bool persisteEntidade = true)
        {
            try
            {
                var registro = new TAB_RegrasICMSProdutosCategoriaFiscal();

                // Validation runs with NotValidating rather than an insert mode.
                var tipoDeValidacao = TipoDeValidacao.NotValidating;

                // The rule entity takes precedence over the code when set, so a link can be
                // attached to a rule object rather than only its key.
                if (produtosCategoriaFiscal.TAB_RegrasICMS != null)
                    registro.TAB_RegrasICMS = produtosCategoriaFiscal.TAB_RegrasICMS;
                else
                    registro.CodRegrasICMS = produtosCategoriaFiscal.CodRegrasICMS;

                registro.CodProdutosCategoriaFiscal = produtosCategoriaFiscal.CodProdutosCategoriaFiscal;

                registro.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasICMSProdutosCategoriaFiscal.Add(registro);
                if (persisteEntidade)
                    _db.SaveChanges();

                return registro;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
