using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos
{
    /// <summary>
    /// Deletes saldo/crédito records. A caller that passes its own context can queue several
    /// deletions and commit them with one SaveChanges.
    /// </summary>
    public class ExcluirSaldosCreditos
    {
        /// <summary>
		/// Objeto que representa uma instância da Classe de conexão com o banco de dados
		/// </summary>
		private DataBaseEntities _db;


        #region Construtor
        /// <summary>
		/// Construtor padrão da classe
		/// </summary>
		/// <param name="db">Contexto do banco de dados, se não informado um novo contexto irá ser criado</param>
		public ExcluirSaldosCreditos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Método para excluir um cadastro de saldos e créditos
        /// </summary>
        /// <param name="codSaldoCredito">Código do cadastro de saldos e créditos que será excluído</param>
        /// <param name="persisteEntidade">Parâmetro para informar se o cadastro será persistido no final do método.</param>
        public void Excluir(int codSaldoCredito, bool persisteEntidade = true)
        {
            try
            {
                Repositorio.ModelERP.TAB_EFDContribuicoesSaldosCreditos cs = this._db.TAB_EFDContribuicoesSaldosCreditos.Find(codSaldoCredito);

                if (cs == null)
                    throw new RegraDeNegocioException("Registro do Saldo de Crédito não foi encontrado para realizar a exclusão.");

                // Validation runs before Remove, so a rule failure leaves the entity tracked and
                // not marked for deletion.
                cs.Validar(Util.TipoDeValidacao.Excluir, _db);

                this._db.TAB_EFDContribuicoesSaldosCreditos.Remove(cs);

                // With false the removal is only pending on the context, and the caller must call
                // SaveChanges.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException erro)
            {
                throw new RegraDeNegocioException(erro.Message, erro);
            }

        }


        /// <summary>
        /// Método para excluir um cadastro de saldos e créditos
        /// </summary>
        /// <param name="codSaldos">Códigos do saldos e créditos que serão excluídos</param>
        /// <param name="persisteEntidade">Parâmetro para informar se o cadastro será persistido no final do método.</param>
        public void Excluir(List<int> codSaldos, bool persisteEntidade = true)
        {
            try
            {
                // An empty list does nothing, not even SaveChanges.
                if (codSaldos.Count > 0)
                {
                    foreach (var cod in codSaldos)
                    {
                        // Codes of zero or less are skipped rather than passed to Find, where they
                        // would fail as not found.
                        if (cod > 0)
                        {
                            // Each item is removed without saving, so one SaveChanges below
                            // commits the whole list. A failure on any item throws before that
                            // save, but earlier removals stay pending on the context.
                            Excluir(cod, false);
                        }
                    }

                    if (persisteEntidade)
                        _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException erro)
            {
                throw new RegraDeNegocioException(erro.Message, erro);
            }

        }
    }
}
