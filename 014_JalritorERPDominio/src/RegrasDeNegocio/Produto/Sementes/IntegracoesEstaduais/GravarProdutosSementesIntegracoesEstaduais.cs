/*
 * Inserts a seed product state integration row from its view model. The fields are copied onto a
 * new table entity, which is validated for insertion, added to the context and optionally saved.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais
{
    public class GravarProdutosSementesIntegracoesEstaduais
    {
        private DataBaseEntities _db;

        public GravarProdutosSementesIntegracoesEstaduais(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public TAB_ProdutosSementesIntegracoesEstaduais Gravar(MV_ProdutosSementesIntegracoesEstaduais ProdutosSementesIntegracoesEstaduais, bool persisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Insercao;
                // Cod from the model is not copied, so every call adds a new row and never updates
                // an existing one.
                TAB_ProdutosSementesIntegracoesEstaduais Entidade = new TAB_ProdutosSementesIntegracoesEstaduais();
                Entidade.CodProdutos = ProdutosSementesIntegracoesEstaduais.CodProdutos;
                Entidade.TipoIntegracaoEstadual = ProdutosSementesIntegracoesEstaduais.TipoIntegracaoEstadual;
                Entidade.CodIntegracaoEstadual = ProdutosSementesIntegracoesEstaduais.CodIntegracaoEstadual;
                Entidade.DescricaoIntegracaoEstadual = ProdutosSementesIntegracoesEstaduais.DescricaoIntegracaoEstadual;
                Entidade.QuantidadeVolumeEmbalagem = ProdutosSementesIntegracoesEstaduais.QuantidadeVolumeEmbalagem;

                // Validation runs before Add, so a rejected entity never enters the context.
                Entidade.Validar(tipoDeValidacao, _db);

                _db.TAB_ProdutosSementesIntegracoesEstaduais.Add(Entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                // Returned whether or not it was saved. With persisteEntidade false, the caller's
                // own SaveChanges writes it.
                return Entidade;

            }
            catch (RegraDeNegocioException e)
            {
                // Business rule errors are rethrown as a new RegraDeNegocioException with the same
                // message and the original as inner exception. Other exceptions pass through
                // untouched.
                throw new RegraDeNegocioException(e.Message, e);
            }

        }
    }
}
