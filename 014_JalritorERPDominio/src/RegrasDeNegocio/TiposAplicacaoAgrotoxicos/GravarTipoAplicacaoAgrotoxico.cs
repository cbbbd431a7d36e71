using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos
{
    /// <summary>
    /// Classe responsável por gravar as informações de uma Tipo de Aplicação de Agrotóxico.
    /// </summary>
    public class GravarTipoAplicacaoAgrotoxico
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public GravarTipoAplicacaoAgrotoxico(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Método responsável por inserir ou atualizar as informações de Descrição de um Tipo de Aplicação de Agrotóxico.
        /// </summary>
        /// <param name="tiposAplicacoesAgrotoxico">Entidade a ser criada ou editada.</param>
        /// <returns>Retorna a Entidade persistida</returns>
        public TAB_TiposAplicacaoAgrotoxicos Gravar(MV_TiposAplicacaoAgrotoxicos tiposAplicacoesAgrotoxico)
        {
            try
            {
                var tipoAplicacao = new TAB_TiposAplicacaoAgrotoxicos();
                var tipoValidacao = TipoDeValidacao.Insercao;

                if (tiposAplicacoesAgrotoxico.Edit)
                {
                    tipoAplicacao = _db.TAB_TiposAplicacaoAgrotoxicos.Find(tiposAplicacoesAgrotoxico.Cod);
                    if (tipoAplicacao == null)
                        throw new RegraDeNegocioException("Tipo  de Aplicação Agrotóxico não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Atualizacao;
                }

                // The code is copied on insertion too, so the caller supplies it, for example from
                // PegarProximoCodigo.
                tipoAplicacao.Cod = tiposAplicacoesAgrotoxico.Cod;
                tipoAplicacao.Descricao = tiposAplicacoesAgrotoxico.Descricao;

                tipoAplicacao.Validar(tipoValidacao, _db);

                if (tiposAplicacoesAgrotoxico.Edit)
                    _db.Entry(tipoAplicacao).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_TiposAplicacaoAgrotoxicos.Add(tipoAplicacao);

                // Unlike the freight save, this always saves at once.
                _db.SaveChanges();
                
                return tipoAplicacao;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
        /// <summary>
        /// Obtém o próximo código a ser inserido na tabela e o retorna.
        /// </summary>
        /// <returns></returns>
        public int PegarProximoCodigo()
        {

            try
            {
                var repositorio = new RepositorioEF<TAB_TiposAplicacaoAgrotoxicos>();

                return repositorio.GetNext(x => x.Cod);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
