/*
 * Inserts or updates a seed treatment from its view model and saves at once. Only the company,
 * product, treatment and date fields are copied. Validation runs before the entity is attached or
 * added.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes
{
    public class GravarTratamentoSementes
    {
        private readonly DataBaseEntities _db;

        public GravarTratamentoSementes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_TratamentosSementes Gravar(Entidades.MV_TratamentoSementes mvTratamentoSementes)
        {
            var entidadeEF = new TAB_TratamentosSementes();
            TipoDeValidacao validacao = TipoDeValidacao.Insert;

            // Update needs both Edit true and Cod greater than zero. A null Edit counts as false.
            // For example, Edit true with Cod 0 creates a new record.
            if (mvTratamentoSementes.Edit.GetValueOrDefault() && mvTratamentoSementes.Cod > 0)
            {
                entidadeEF = _db.TAB_TratamentosSementes.Find(mvTratamentoSementes.Cod);
                
                // An unknown Cod on edit throws RegraDeNegocioException before any field is
                // changed.
                if (entidadeEF == null)
                    throw new RegraDeNegocioException("Tratamento não encontrado, não foi possível efetuar a atualização.");

                validacao = TipoDeValidacao.Update;
            }

            entidadeEF.CodEmpresas = mvTratamentoSementes.CodEmpresas;
            entidadeEF.CodProdutos = mvTratamentoSementes.CodProdutos;
            entidadeEF.CodSementesTratamentos = mvTratamentoSementes.CodSementesTratamentos;
            entidadeEF.DataTratamento = mvTratamentoSementes.DataTratamento;

            entidadeEF.Validar(validacao, _db);

            // The entity is marked Modified so every mapped column is written on save.
            if (validacao == TipoDeValidacao.Update)
                _db.Entry(entidadeEF).State = System.Data.Entity.EntityState.Modified;
            else
                _db.TAB_TratamentosSementes.Add(entidadeEF);

            // Saving here gives the returned entity its database-assigned Cod on insert.
            _db.SaveChanges();

            return entidadeEF;
        }
    }
}
