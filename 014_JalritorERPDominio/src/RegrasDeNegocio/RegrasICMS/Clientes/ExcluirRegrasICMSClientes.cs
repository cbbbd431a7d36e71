using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes
{
    /// <summary>
    /// Classe responsável por executar a exclusão dos clientes da regra de ICMS
    /// </summary>
    public sealed class ExcluirRegrasICMSClientes
    {
        #region " Atributos "

        private readonly DataBaseEntities _db;

        #endregion

        #region " Construtores "

        /// <summary>
        /// Construtor da classe que exclui as clientes da regra de ICMS
        /// </summary>
        /// <param name="db">Objeto responsável por fazer a conexão ao banco de dados</param>
        public ExcluirRegrasICMSClientes(DataBaseEntities db)
        {
            // With no context supplied, the class opens its own. Removals made here are then saved
            // only through that context.
            _db = db ?? new DataBaseEntities();

        }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Método que executa a exclusão dos clientes da regra de ICMS
        /// </summary>
        /// <param name="codRegrasICMSClientes">Código da entidade que representa os dados do cliente da regra de ICMS</param>
        public void Excluir(int codRegrasICMSClientes, bool persisteEntidade = true)
        {
            // The key is the link code, not the customer code. Find checks entities already
            // tracked by the context before querying the database.
            TAB_RegrasICMSClientes tabRegrasICMSClientes = _db.TAB_RegrasICMSClientes.Find(codRegrasICMSClientes);

            // An unknown code throws. In the list overload this stops the loop before its
            // SaveChanges, but earlier removals stay pending in the context.
            if (tabRegrasICMSClientes == null)
                throw new RegraDeNegocioException("Não foi possível remover, cliente da regra ICMS não encontrada");

            //Valida os dados da entidade
            tabRegrasICMSClientes.Validar(TipoDeValidacao.Deletar, _db);

            //Remove do contexto do entity framework
            _db.TAB_RegrasICMSClientes.Remove(tabRegrasICMSClientes);

            // With false, the removal stays pending so the caller can save it together with other
            // changes in one SaveChanges.
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Método que executa a exclusão dos clientes da regra de ICMS
        /// </summary>
        /// <param name="codRegrasICMSClientes">Lista com os códigos dos clientes da regra de ICMS a serem deletados</param>
        public void Excluir(List<int> codRegrasICMSClientes, bool persisteEntidade = true)
        {
            //Exclui os clientes da regra de ICMS
            foreach (int codRegrasICMSCliente in codRegrasICMSClientes)
            {
                // Passes false so every removal is committed by the single SaveChanges below. An
                // empty list removes nothing, but SaveChanges still runs when persisteEntidade is
                // true.
                Excluir(codRegrasICMSCliente, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }

        #endregion
    }
}
