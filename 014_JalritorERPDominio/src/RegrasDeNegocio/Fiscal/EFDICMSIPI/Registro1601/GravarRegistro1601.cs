/*
 * Inserts or updates a Registro 1601 row from the input model. With Edit set, it loads the
 * existing row by Cod and validates for Alterar; otherwise it fills a new entity and validates for
 * Criar. Both paths use the same field copy. Validation runs before Add or the Modified mark, so a
 * new row that fails validation never enters the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public class GravarRegistro1601
    {
        private DataBaseEntities db;

        public GravarRegistro1601(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }
        public TAB_EFDICMS_1601 Gravar(Entidades.Registro1601 efd1601, bool PersisteEntidade)
        {
            try
            {
                var rEntity = new TAB_EFDICMS_1601();
                var tipo = TipoDeValidacao.Criar;

                if (efd1601.Edit)
                {
                    // Find returns the tracked instance, so the assignments below change it in
                    // place.
                    rEntity = db.TAB_EFDICMS_1601.Find(efd1601.Cod);
                    if (rEntity == null)
                        throw new RegraDeNegocioException("Registro 1601 não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipo = TipoDeValidacao.Alterar;
                }

                rEntity.AnoMes = efd1601.AnoMes;
                rEntity.CodEmpresas = efd1601.CodEmpresas;
                rEntity.CodClientesPagamento = efd1601.CodClientesPagamento;
                rEntity.CodClientesIntermediador = efd1601.CodClientesIntermediador;
                rEntity.ValorBrutoVendas = efd1601.ValorBrutoVendas;
                rEntity.ValorBrutoPrestacaoServico = efd1601.ValorBrutoPrestacaoServico;
                rEntity.ValorTotalOutros = efd1601.ValorTotalOutros;

                rEntity.Validar(tipo, db);

                if (efd1601.Edit)
                {
                    // Setting the state to Modified marks every property as changed, so the update
                    // writes all columns and not only the ones that differ.
                    db.Entry(rEntity).State = EntityState.Modified;
                }
                else
                    db.TAB_EFDICMS_1601.Add(rEntity);

                // With PersisteEntidade false, the insert or update waits for a later SaveChanges
                // on the same context.
                if (PersisteEntidade)
                    db.SaveChanges();

                return rEntity;
            }
            catch (RegraDeNegocioException e)
            {
                // Rewraps business-rule failures with the same message and the original as the
                // inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
