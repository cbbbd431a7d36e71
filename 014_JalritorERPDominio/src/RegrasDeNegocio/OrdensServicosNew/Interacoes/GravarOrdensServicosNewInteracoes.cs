/*
 * Copies a MV_OrdensServicosNewInteracoes into a new TAB_OrdensServicosNewInteracoes row, adds it
 * to the context and saves only when asked.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicosNew.Interacoes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicosNew.Interacoes
{
    /// <summary>
    /// Records a note (interaction) on a service order.
    /// </summary>
    public class GravarOrdensServicosNewInteracoes
    {
        private DataBaseEntities db;

        public GravarOrdensServicosNewInteracoes(DataBaseEntities db = null)
        {
            // A context passed in is shared, so the note is written by the same SaveChanges as the
            // caller's other changes.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Adds the note to the context; with persisteEntidade false it stays pending until the
        /// caller saves.
        /// </summary>
        public TAB_OrdensServicosNewInteracoes Gravar(MV_OrdensServicosNewInteracoes interacao, bool persisteEntidade)
        {
            // Codes are copied as given, nulls included. No check here confirms that the order,
            // status or user exists.
            var tabInteracao = new TAB_OrdensServicosNewInteracoes
            {
                CodOrdensServicosNew = interacao.CodOrdensServicosNew,
                CodOrdensServicosNewStatus = interacao.CodOrdensServicosNewStatus,
                CodUsuarios = interacao.CodUsuarios,
                Data = interacao.Data ?? DateTime.Now,
                Texto = interacao.Texto
            };

            db.TAB_OrdensServicosNewInteracoes.Add(tabInteracao);

            // The returned entity is the one added to the context, whether or not it has been
            // saved yet.
            if (persisteEntidade)
                db.SaveChanges();

            return tabInteracao;
        }
    }
}
