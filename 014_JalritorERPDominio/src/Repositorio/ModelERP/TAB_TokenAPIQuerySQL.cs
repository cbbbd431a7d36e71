/*
 * Holds an SQL query registered under an API token, with its description, SQL text, type and
 * return type. Validar stores the validation type and context, runs the inherited Validar(), and
 * writes an audit entry naming Cod and Descricao. On insert and update it requires a description
 * and SQL text and rejects a second query with the same description. Problems are added to
 * _inconformidades instead of being thrown.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    #region using
    using System.Linq;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    #endregion

    public class TAB_TokenAPIQuerySQL : EntidadeRN, IEntidade
    {
        #region iterface
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Token SQL Query API [{Cod.ToString()} - {Descricao}]", "Token SQL Query API", Cod.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }
        #endregion

        #region ajustes

        private void AjustarCampos()
        {
        }
        private void ValidarCampos()
        {
            // Whitespace-only text counts as missing, for Descricao here and for QuerySQL below.
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TokenAPIQuerySQL>(x => x.Descricao)));

            if (string.IsNullOrWhiteSpace(QuerySQL))
                _inconformidades.Add(new RegraInvalida("Query SQL não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TokenAPIQuerySQL>(x => x.QuerySQL)));
        }
        private void ValidarRegistroDuplicado()
        {
            // The search covers every row of the table, not only rows with the same CodTokenAPI,
            // so two tokens cannot share a query description. The row's own Cod is excluded so an
            // update does not clash with itself.
            IQueryable<TAB_TokenAPIQuerySQL> registros = _db.TAB_TokenAPIQuerySQL.Where(q => q.Cod != Cod && q.Descricao == Descricao);
            if (registros.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Query SQL com esta descrição já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TokenAPIQuerySQL>(x => x.Descricao)));
            }
        }

        #endregion

        public TAB_TokenAPIQuerySQL()
        {
        }

        public int Cod { get; set; }
        /// <summary>
        /// CodTokenAPI is a non-nullable link to TAB_TokenAPI and is not checked here.
        /// </summary>
        public int CodTokenAPI { get; set; }
        public string Descricao { get; set; }
        public string QuerySQL { get; set; }
        public TipoTokenAPIQuerySQL Tipo { get; set; }
        public TipoRetornoTokenAPIQuerySQL TipoRetorno { get; set; }

        public virtual TAB_TokenAPI TAB_TokenAPI { get; set; }
    }
}
