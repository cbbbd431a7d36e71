/*
 * Inserts or updates grain-contract CPR references through the held context. Gravar copies the two
 * foreign-key codes onto a new or loaded row and validates it with Salvar or Atualizar. It then
 * either adds the row or marks it modified. SaveChanges runs only when persisteEntidade is true.
 * The list form saves each item without persisting and commits them all together.
 */
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR
{
    public class GravarReferenciasContratosGraosCompraCPR
    {
        DataBaseEntities db;

        public GravarReferenciasContratosGraosCompraCPR(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public TAB_ContratosGraosReferenciasContratosGraosCPR Gravar(ContratosGraosReferenciasContratosGraosCPR referenciasContratoCompra, bool persisteEntidade)
        {
            try
            {
                var entity = new TAB_ContratosGraosReferenciasContratosGraosCPR();
                var tipoValidacao = TipoDeValidacao.Salvar;
                // Edit switches to update mode: the row is loaded by Cod, replacing the fresh
                // entity, and a missing row raises a business-rule error.
                if (referenciasContratoCompra.Edit)
                {
                    entity = db.TAB_ContratosGraosReferenciasContratosGraosCPR.Find(referenciasContratoCompra.Cod);
                    if (entity == null)
                        throw new RegraDeNegocioException("Cadastro da Referência(Compra/CPR) do Contrato de Venda não foi encontrado, não foi possível realizar a atualização.");

                    tipoValidacao = TipoDeValidacao.Atualizar;

                }
                entity.CodContratosGraos = referenciasContratoCompra.CodContratosGraos;
                entity.CodContratosGraosCPR = referenciasContratoCompra.CodContratosGraosCPR;


                entity.Validar(tipoValidacao, db);

                // Setting Modified marks every column for update. Without persisting, the returned
                // entity only carries pending, unsaved changes.
                if (referenciasContratoCompra.Edit)
                    db.Entry(entity).State = System.Data.Entity.EntityState.Modified;
                else
                    db.TAB_ContratosGraosReferenciasContratosGraosCPR.Add(entity);

                if (persisteEntidade)
                    db.SaveChanges();
                return entity;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        public void Gravar(List<ContratosGraosReferenciasContratosGraosCPR> referenciasContratoCompra, bool persisteEntidade)
        {
            // An empty list skips SaveChanges entirely, even when persisteEntidade is true. A
            // failing item stops the loop before anything is saved.
            if (referenciasContratoCompra.Count > 0)
            {
                foreach (var referencia in referenciasContratoCompra)
                {
                    Gravar(referencia, false);
                }
                if (persisteEntidade)
                    db.SaveChanges();
            }
        }
    }
}
