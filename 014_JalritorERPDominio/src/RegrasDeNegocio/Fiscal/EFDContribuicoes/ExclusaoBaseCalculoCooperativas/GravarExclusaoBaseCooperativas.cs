/*
 * Inserts or updates a cooperative base-exclusion row from an MV_ExclusaoBaseCooperativas. Edit
 * decides the path: it either loads the existing row by Cod or starts a new entity. Both paths
 * then copy the same fields, validate with the matching TipoDeValidacao and register the entity
 * with the context. SaveChanges runs only when persisteEntidade is true, so a caller passing a
 * shared context can batch several writes and save once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas
{
    public class GravarExclusaoBaseCooperativas
    {
        private DataBaseEntities _db;

        public GravarExclusaoBaseCooperativas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_EFDContribuicoesExclusaoBaseCooperativa Gravar(MV_ExclusaoBaseCooperativas ajustes, bool persisteEntidade)
        {
            try
            {
                var exclusaoBaseCooperativa = new TAB_EFDContribuicoesExclusaoBaseCooperativa();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluindo;

                if (ajustes.Edit)
                {
                    // A missing Cod is an error here; an edit never falls back to inserting.
                    exclusaoBaseCooperativa = _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Find(ajustes.Cod);

                    if (exclusaoBaseCooperativa == null)
                        throw new RegraDeNegocioException("Registro referente a Exclusão da Base não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Editando;
                }

                exclusaoBaseCooperativa.CodEmpresasMatriz = ajustes.CodEmpresasMatriz;
                exclusaoBaseCooperativa.Tipo = ajustes.Tipo;
                // AnoMes comes from the model getter, so a six-character AnoMesTela such as
                // "032024" is stored as 202403.
                exclusaoBaseCooperativa.AnoMes = ajustes.AnoMes;
                exclusaoBaseCooperativa.CodigoContribuicao = ajustes.CodigoContribuicao;
                exclusaoBaseCooperativa.ValorExclusaoGeral = ajustes.ValorGeral;
                exclusaoBaseCooperativa.ValorExclusaoEspecifico = ajustes.ValorEspecifico;

                // Validation sees the new values but runs before Add or the state change, so a
                // rejected new entity is never added to the context.
                exclusaoBaseCooperativa.Validar(tipoDeValidacao, _db);

                if (ajustes.Edit)
                    _db.Entry(exclusaoBaseCooperativa).State = EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Add(exclusaoBaseCooperativa);

                if (persisteEntidade)
                    _db.SaveChanges();

                return exclusaoBaseCooperativa;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
