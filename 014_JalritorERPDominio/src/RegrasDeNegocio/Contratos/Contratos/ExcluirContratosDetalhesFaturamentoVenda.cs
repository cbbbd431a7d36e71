using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Transactions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    /// Regra de Exclusão das parcelas do contrato
    /// </summary>
    public class ExcluirContratosDetalhesFaturamentoVenda
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Regra de exclusão de detalhes do faturamento de venda 
        /// </summary>
        /// <param name="db">Conexão fornecida pelo chamador.</param>
        public ExcluirContratosDetalhesFaturamentoVenda(DataBaseEntities db = null)
        {
            // Without a context from the caller, the rule creates and keeps its own, and its
            // changes are saved apart from the caller's.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Excluir detalhamento de faturamento do contrato.
        /// </summary>
        /// <param name="codContratosDetalhesFaturamentoVenda">Código detalhamento faturamento</param>
        /// <param name="persisteEntidade">Salvar informações no db</param>
        public void Excluir(int codContratosDetalhesFaturamentoVenda, Boolean persisteEntidade = true)
        {
            TAB_ContratosDetalhesFaturamentoVenda contratoDet = _db.TAB_ContratosDetalhesFaturamentoVenda.Find(codContratosDetalhesFaturamentoVenda);

            if (contratoDet == null)
                throw new RegraDeNegocioException("Detalhe Faturamento não foi encontrado para realizar a exclusão.");

            // Validation runs before Remove, so a rejected deletion throws with nothing marked for
            // removal.
            contratoDet.Validar(Util.TipoDeValidacao.Exclusao, _db);

            _db.TAB_ContratosDetalhesFaturamentoVenda.Remove(contratoDet);

            // With persisteEntidade false the removal stays pending in _db until the caller saves.
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Excluir várias parcelas do contrato
        /// </summary>
        /// <param name="listaCodContratosDetalhesFaturamentoVenda">Lista de cod das parcelas do contrato que serão removidas.</param>
        /// <param name="persisteEntidade">Salvar informações no db</param>
        public void Excluir(List<int> listaCodContratosDetalhesFaturamentoVenda, Boolean persisteEntidade = true)
        {
            // Each code is validated and removed in turn. A missing or invalid code throws midway,
            // and earlier removals stay pending in the context, unsaved.
            foreach (int cod in listaCodContratosDetalhesFaturamentoVenda)
            {
                Excluir(cod, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
