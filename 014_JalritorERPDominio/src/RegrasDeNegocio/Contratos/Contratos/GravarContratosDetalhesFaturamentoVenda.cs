/*
 * Inserts or updates a sale billing installment of a contract, and links an installment to an
 * invoice. Gravar treats Cod > 0 as an update: it loads the existing row and starts a new entity
 * otherwise. It then resolves the parent contract, copies the values, validates, and either marks
 * the entity modified or adds it. When PersisteEntidade is false, the change stays pending in the
 * context, so the caller can save several writes together. VincularNotaParcela only accepts an
 * installment that has no invoice yet, and it saves at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Transactions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    /// Classe para gravar as informações do detalhamento do faturamento do contrato.
    /// </summary>
    public class GravarContratosDetalhesFaturamentoVenda
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Regra de gravação do detalhamento do faturamento do contrato.
        /// </summary>
        /// <param name="db">Conexão fornecida pelo chamador.</param>
        public GravarContratosDetalhesFaturamentoVenda(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }


        /// <summary>
        /// Gravar detalhamento do faturamento do contrato
        /// </summary>
        /// <param name="detalheFaturamento">Informações do detalhamento.</param>
        /// <param name="PersisteEntidade">Salvar informações no db</param>
        public TAB_ContratosDetalhesFaturamentoVenda Gravar(ContratosDetalhesFaturamentoVenda detalheFaturamento, Boolean PersisteEntidade)
        {
            try
            {
                var contratoDet = new TAB_ContratosDetalhesFaturamentoVenda();

                Util.TipoDeValidacao tipoValidacaoDest =  Util.TipoDeValidacao.Insercao;

                // Example: Cod 0 gives Insercao and Add, while Cod 15 runs Find(15), Alteracao and
                // the Modified state. A negative Cod is treated as a new row.
                if (detalheFaturamento.Cod > 0)
                {
                    contratoDet = _db.TAB_ContratosDetalhesFaturamentoVenda.Find(detalheFaturamento.Cod);

                    if (contratoDet == null)
                        throw new RegraDeNegocioException("Detalhe de Faturamento não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacaoDest = Util.TipoDeValidacao.Alteracao;
                }

                TAB_Contratos contratos = null;
                // A contract already attached to the input saves a lookup. Otherwise
                // PesquisarContratos runs on the same _db, so the contract is tracked by the
                // context that will save the installment.
                if (detalheFaturamento.TAB_Contratos == null)
                    contratos = new PesquisarContratos(_db).Pesquisar(detalheFaturamento.CodContratos);
                else
                    contratos = detalheFaturamento.TAB_Contratos;

                contratoDet.CodContratos = detalheFaturamento.CodContratos;
                contratoDet.Valor = detalheFaturamento.Valor;
                contratoDet.Data = detalheFaturamento.Data;
                contratoDet.TAB_Contratos = contratos;

                // Validation runs before the entity is added or marked modified. If it throws, a
                // new entity never enters the context.
                contratoDet.Validar(tipoValidacaoDest, _db);

                #region [++++++ Entity ++++++]

                if (detalheFaturamento.Cod > 0)
                    _db.Entry(contratoDet).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ContratosDetalhesFaturamentoVenda.Add(contratoDet);

                #endregion

                // Salvando dados.
                if (PersisteEntidade)
                    _db.SaveChanges();


                return contratoDet;
            }
            catch (RegraDeNegocioException regraException)
            {
                // Business exceptions are rethrown with the same message and the original as the
                // inner exception. Any other exception propagates unchanged.
                throw new RegraDeNegocioException(regraException.Message, regraException);
            }
        }

        /// <summary>
        /// Atualiza parcela contrato, vinculando nota fiscal à parcela.
        /// </summary>
        /// <param name="codDetalhamento">Código do detalhamento.</param>
        /// <param name="codNotas">Código da nota fiscal de serviço.</param>
        public void VincularNotaParcela(int codDetalhamento, int codNotas)
        {
            var contratoDet = new TAB_ContratosDetalhesFaturamentoVenda();
            // The CodNotas == null filter means that an unknown Cod and an installment that
            // already has an invoice both end in the same error below. An existing link is never
            // replaced.
            contratoDet = _db.TAB_ContratosDetalhesFaturamentoVenda.Where(det => det.Cod == codDetalhamento && det.CodNotas == null).FirstOrDefault();

            if (contratoDet == null)
                throw new RegraDeNegocioException("Detalhe de Faturamento não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");


            _db.Entry(contratoDet).Property(x => x.CodNotas).IsModified = true;
            contratoDet.CodNotas = codNotas;
            // The save here always runs, so it also commits any other changes left pending in a
            // shared context.
            _db.SaveChanges();
        }
    }
}
