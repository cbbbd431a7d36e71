using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra
{
    /// <summary>
    /// Classe que efetua a exclusão de Regras de Atribuição para Tabelas de Preços
    /// </summary>
    public class ExcluirRegrasAtribuicaoTabelasPrecos
    {

        DataBaseEntities _db;

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="db">Conexão a ser utilizada (Não obrigatória)</param>
        public ExcluirRegrasAtribuicaoTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Efetua a exclusão da regra informada.
        /// </summary>
        /// <param name="codRegras">Código da Regra de Atribuição para Tabela de Preços a ser removida</param>
        /// <param name="persisteEntidade">Informe <c>true</c> para efetuar o <c>SaveChanges</c> do banco de dados</param>
        public void Excluir(int codRegras, bool persisteEntidade)
        {
            // Find first checks entities already tracked by this context, so on a shared context a
            // rule loaded earlier is the same instance.
            TAB_RegrasAtribuicaoTabelasPreco _regrasAtribuicaoTabelasPrecos = _db.TAB_RegrasAtribuicaoTabelasPreco.Find(codRegras);
            if (_regrasAtribuicaoTabelasPrecos == null)
                throw new RegraDeNegocioException("Não foi possível remover, regra não encontrada.");

            // Validation runs before Remove, so a rejected deletion leaves the context unchanged.
            _regrasAtribuicaoTabelasPrecos.Validar(TipoDeValidacao.Excluir, _db);
            
            _db.TAB_RegrasAtribuicaoTabelasPreco.Remove(_regrasAtribuicaoTabelasPrecos);

            // With false, the removal stays pending in the context until the caller saves it.
            if (persisteEntidade)
                _db.SaveChanges();
        }

    }
}
