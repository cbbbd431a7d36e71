/*
 * Saves one treated-lot line into TAB_TratamentosSementesLotes on the given context. It either
 * updates the stored row or adds a new one, validates it, and saves only when asked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes
{
    public class GravarTratamentoSementesLotes
    {
        private DataBaseEntities _db;
        public GravarTratamentoSementesLotes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        public TAB_TratamentosSementesLotes Gravar(MV_TratamentoSementesLotes mvTratamentoSementesLotes, bool persisteEntidade = false)
        {
            var tratamentoSementesLotes = new TAB_TratamentosSementesLotes();

            var tipoValidacao = TipoDeValidacao.Inclusao;
            // Both conditions are required for an update. With Edit null or false, a positive Cod
            // still leads to a new row being inserted.
            if (mvTratamentoSementesLotes.Edit == true && mvTratamentoSementesLotes.Cod > 0)
            {
                tratamentoSementesLotes = _db.TAB_TratamentosSementesLotes.Find(mvTratamentoSementesLotes.Cod);

                if (tratamentoSementesLotes == null) throw new RegraDeNegocioException("Tratamento não encontrado para o lote " + mvTratamentoSementesLotes.Lote + ", não foi possível efetuar a atualização.");

                tipoValidacao = TipoDeValidacao.Edicao;
            }

            // Only these three fields are copied, so on an edit the row's other stored values stay
            // as loaded.
            tratamentoSementesLotes.CodTratamentosSementes = mvTratamentoSementesLotes.CodTratamentosSementes;
            tratamentoSementesLotes.QuantidadeTratada = mvTratamentoSementesLotes.QuantidadeTratada;
            tratamentoSementesLotes.Lote = mvTratamentoSementesLotes.Lote;

            // Validation gets the chosen mode and runs before the row is tracked, so a failure
            // leaves the context without this row added or marked.
            tratamentoSementesLotes.Validar(tipoValidacao, _db);

            if (tipoValidacao.Equals(TipoDeValidacao.Edicao)) _db.Entry(tratamentoSementesLotes).State = EntityState.Modified;
            else _db.TAB_TratamentosSementesLotes.Add(tratamentoSementesLotes);

            // persisteEntidade defaults to false. The caller must then save the context to write
            // the row.
            if (persisteEntidade) _db.SaveChanges();

            return tratamentoSementesLotes;
        }
    }
}
