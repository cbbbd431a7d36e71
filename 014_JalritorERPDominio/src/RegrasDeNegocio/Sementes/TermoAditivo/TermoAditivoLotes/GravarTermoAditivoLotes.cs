/*
 * Builds one additive-term lot row from a screen MV_Lotes, validates it and adds it to the given
 * context. It saves only when asked. GravarTermoAditivo calls this for each selected lot, with
 * saving off and with the term's TipoAditivo.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.TermoAditivoLotes
{
    public class GravarTermoAditivoLotes
    {
        private readonly DataBaseEntities _db;
        public GravarTermoAditivoLotes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// tipoAditivo defaults to Reembalagem and is passed on to validation. Callers saving
        /// another kind of term must pass it explicitly.
        /// </summary>
        public TAB_SementesTermoAditivoLotes Gravar(MV_Lotes mvLotes, bool persisteEntidade = false, TipoAditivo tipoAditivo = TipoAditivo.Reembalagem)
        {
            var termoAditivoLotes = new TAB_SementesTermoAditivoLotes();
            var tipoValidacao = TipoDeValidacao.Inclusao;

            // MV_Lotes.Cod holds the lot's code here, not this row's key. The row's own key is
            // left for the database.
            termoAditivoLotes.CodLote = mvLotes.Cod;
            // When the row is also added to a term's collection, as GravarTermoAditivo does,
            // Entity Framework links it to that term when saving.
            termoAditivoLotes.CodTermoAditivo = mvLotes.CodTermoAditivo;
            termoAditivoLotes.NumeroEmbalagensOriginal = mvLotes.NumeroEmbalagensOriginal;
            termoAditivoLotes.PesoEmbalagemOriginal = mvLotes.PesoEmbalagemOriginal;
            termoAditivoLotes.NumeroEmbalagensNovo = mvLotes.NumeroEmbalagensNovo;
            termoAditivoLotes.PesoEmbalagemNovo = mvLotes.PesoEmbalagemNovo;
            termoAditivoLotes.DataTratamento = mvLotes.DataTratamento;
            termoAditivoLotes.CodSementesTratamentos = mvLotes.CodSementesTratamentos;

            termoAditivoLotes.Validar(tipoValidacao, _db, tipoAditivo);

            if (tipoValidacao.Equals(TipoDeValidacao.Edicao)) _db.Entry(termoAditivoLotes).State = EntityState.Modified;
            else _db.TAB_SementesTermoAditivoLotes.Add(termoAditivoLotes);

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
            return termoAditivoLotes;
        }
    }
}
