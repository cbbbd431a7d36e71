using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens
{
    /// <summary>
    /// Saves the fixed choices of a custom filter (TAB_FiltrosParametrosPersonalizadosItens).
    /// </summary>
    public class GravarFiltrosParametrosItens
    {
        private DataBaseEntities _db;

        public GravarFiltrosParametrosItens(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Builds a new choice and validates it as an insert before it is added to the context; with
        /// persisteEntidade false it waits for the caller's SaveChanges (with its filter).
        /// </summary>
        public TAB_FiltrosParametrosPersonalizadosItens Gravar(MV_FiltrosParametrosItens mvFiltrosParametrosItens, Boolean persisteEntidade)
        {
            var entity = new TAB_FiltrosParametrosPersonalizadosItens
            {
                CodFiltrosParametrosPersonalizados = mvFiltrosParametrosItens.CodGeradorRelatoriosFiltrosParametros,
                Valor = mvFiltrosParametrosItens.Valor,
                Descricao = mvFiltrosParametrosItens.Descricao
            };

            entity.Validar(TipoDeValidacao.Incluir, _db);

            _db.TAB_FiltrosParametrosPersonalizadosItens.Add(entity);
            if (persisteEntidade)
                _db.SaveChanges();

            return entity;
        }
    }
}
