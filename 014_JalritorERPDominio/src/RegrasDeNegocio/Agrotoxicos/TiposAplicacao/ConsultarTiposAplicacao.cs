using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class ConsultarTiposAplicacao
    {
        #region Propriedades

        private DataBaseEntities _db;

        #endregion Propriedades

        #region Construtores

        public ConsultarTiposAplicacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        #endregion Construtores

        /// <summary>
        /// Método que realiza a consulta aos dados de tipos de aplicação
        /// <para>Retorna um "IQueryable TiposAplicacao"</para>
        /// </summary>
        /// <param name="descricao">Descrição do tipo de aplicação</param>
        public IQueryable<Entidades.TiposAplicacao> CarregarDados(string descricao = "")
        {
            // The projection is deferred and runs against _db only when enumerated.
            IQueryable<Entidades.TiposAplicacao> dados = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos
                .Select(tipo => new Entidades.TiposAplicacao()
                {
                    Cod = tipo.Cod,
                    Descricao = tipo.Descricao
                });

            // Aplica filtro caso exista a propriedade  "descricao"
            if (!string.IsNullOrEmpty(descricao))
                dados = dados.Where(x => x.Descricao.Contains(descricao));

            // An empty or null descricao returns every row. Otherwise Contains filters by
            // substring, which EF translates to SQL LIKE.
            dados = dados.OrderBy(x => x.Cod);
            // Rows come ordered by Cod whether filtered or not.
            return dados;
        }
    }
}
