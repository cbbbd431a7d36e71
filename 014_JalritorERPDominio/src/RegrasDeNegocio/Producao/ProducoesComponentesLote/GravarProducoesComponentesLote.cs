/*
 * Inserts a new lot row for a production component, or updates the quantity of an existing one,
 * and saves at once in both cases. A lote.Cod of 0 selects the insert. The table is then reserved
 * through TabelasEmUso before the next Cod is computed, and it is released in the finally block.
 * Key generation, Add and SaveChanges therefore all happen while the reservation is held. An
 * update loads the row by Cod and changes only its Quantidade.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Producao.ProducoesComponentesLote
{
    public class GravarProducoesComponentesLote
    {
        #region Construtor

        private DataBaseEntities _db;

        public GravarProducoesComponentesLote(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        #endregion Construtor

        #region Gravar
        /// <summary>
        /// grava ou atualiza um lote em produção
        /// </summary>  
        public void Gravar(int codProducoesComponentes, MV_ItensLote lote)
        {
            try
            {
                #region Grava/Atualiza Lote

                TAB_ProducoesComponentesLote producoesComponentesLote = null;
                if (lote.Cod == 0)
                {
                    // The reservation is retried up to 300 times before the key is taken from
                    // GetNext on the Cod column.
                    TabelasEmUso.Reservar(ref _db, new List<string> { "TAB_ProducoesComponentesLote" }, tentativasNecessarias: 300);

                    producoesComponentesLote = new TAB_ProducoesComponentesLote
                    {
                        Cod = new RepositorioEF<TAB_ProducoesComponentesLote> { Context = _db }.GetNext(x => x.Cod),
                        CodProducoesComponentes = codProducoesComponentes,
                        Lote = lote.Lote,
                        Fabricacao = lote.Fabricacao,
                        Validade = lote.Validade,
                        Quantidade = lote.Quantidade,
                    };

                    _db.TAB_ProducoesComponentesLote.Add(producoesComponentesLote);
                }
                else
                {
                    producoesComponentesLote = _db.TAB_ProducoesComponentesLote.Find(lote.Cod);
                    // An unknown Cod on the update path stops with a business-rule message instead
                    // of creating a row.
                    if (producoesComponentesLote == null)
                        throw new RegraDeNegocioException("Lote não foi encontrado, não foi possível realizar a atualização");

                    producoesComponentesLote.Quantidade = lote.Quantidade;
                    // Only Quantidade is flagged as modified, so the update writes that one
                    // column. Lote, Fabricacao and Validade from the input are ignored on this
                    // path.
                    _db.Entry(producoesComponentesLote).Property(x => x.Quantidade).IsModified = true;
                }

                // Unlike the delete class, this method has no persisteEntidade switch and always
                // saves.
                _db.SaveChanges();

                #endregion Grava/Atualiza Lote
            }
            catch (RegraDeNegocioException ex)
            {
                // Throw a new RegraDeNegocio Exception including the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                // Testing lote.Cod again limits the release to the insert path, since this method
                // never changes that value. The release runs even when the insert or the save
                // throws.
                if (lote.Cod == 0)
                    TabelasEmUso.Liberar(ref _db);
            }
        }
        #endregion Gravar
    }
}
