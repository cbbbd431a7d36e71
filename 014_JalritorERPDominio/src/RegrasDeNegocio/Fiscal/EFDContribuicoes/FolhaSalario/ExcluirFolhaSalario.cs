using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario
{
    /// <summary>
    /// Deletes folha de salário records, optionally leaving the commit to the caller.
    /// </summary>
    public class ExcluirFolhaSalario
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
        public ExcluirFolhaSalario(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion
        

        /// <summary>
        /// Método para excluir um cadastro de folha de salário
        /// </summary>
        /// <param name="codFolha">Código do cadastro que será excluído</param>
        /// <param name="persisteEntidade">Parâmetro para informar se o cadastro será persistido no final do método.</param>
        public void Excluir(int codFolha, bool persisteEntidade = true)
        {

            // A missing code throws before any validation or removal happens.
            Repositorio.ModelERP.TAB_EFDContribuicoesM350 fs = this._db.TAB_EFDContribuicoesM350.Find(codFolha);

            if (fs == null)
                throw new RegraDeNegocioException("Registro da Folha de Salário não foi encontrado para realizar a exclusão.");

            // Validation runs before Remove, so a rule failure leaves nothing marked for deletion.
            fs.Validar(Util.TipoDeValidacao.Excluir, _db);

            this._db.TAB_EFDContribuicoesM350.Remove(fs);

            // With false the deletion stays pending until the caller calls SaveChanges on the same
            // context.
            if (persisteEntidade)
                _db.SaveChanges();         

        }

    }
}
