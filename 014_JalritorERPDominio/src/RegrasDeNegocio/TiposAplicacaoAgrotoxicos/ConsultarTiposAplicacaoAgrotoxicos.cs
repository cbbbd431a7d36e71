using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos
{
    /// <summary>
    /// Classe responsável por recuperar lista de Tipos de Aplicações de Agrotóxicos com base em condições informadas e retornar a lista.
    /// </summary>
    public class ConsultarTiposAplicacaoAgrotoxicos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public ConsultarTiposAplicacaoAgrotoxicos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carregar a lista dos Tipos de Aplicações de Agrotóxicos conforme condições informadas
        /// </summary>
        /// <param name="descricao">Descrição informada</param>
        /// <returns>Lista de Tipos de Aplicações de Agrotóxicos carregados.</returns>
        public IQueryable<MV_TiposAplicacaoAgrotoxicos> CarregarDados(string descricao = "")
        {
            // The query is built unexecuted, and the filter and ordering are applied in the
            // database.
            var lstTiposAplicacoesAgrotoxicos = _db.TAB_TiposAplicacaoAgrotoxicos.Select(tipo => new MV_TiposAplicacaoAgrotoxicos
            {
                Cod = tipo.Cod,
                Descricao = tipo.Descricao
            });

            // An empty description returns every type; a null description throws here, because
            // Equals is called on it.
            if (!descricao.Equals(string.Empty))
            {
                lstTiposAplicacoesAgrotoxicos = lstTiposAplicacoesAgrotoxicos.Where(x => x.Descricao.Contains(descricao));
            }

            lstTiposAplicacoesAgrotoxicos = lstTiposAplicacoesAgrotoxicos.OrderBy(x => x.Cod);

            return lstTiposAplicacoesAgrotoxicos;
        }
    }
}
