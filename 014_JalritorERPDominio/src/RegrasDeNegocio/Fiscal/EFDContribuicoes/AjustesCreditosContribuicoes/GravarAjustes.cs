/*
 * Inserts or updates credit adjustments (M110/M510) and contribution adjustments (M220/M620) from
 * an MV_Ajustes screen model. Each method starts from a new entity or, when Edit is set, from the
 * row found by Cod. It then copies every screen field onto the entity and validates it as an
 * inclusion or a change. Finally it adds the entity or marks it modified, and saves only when
 * persisteEntidade is true. Callers that pass their own context with persisteEntidade false can
 * combine several writes into one SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes
{
    public class GravarAjustes
    {
        private DataBaseEntities _db = null;

        public GravarAjustes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns the tracked entity in both paths, so a caller that holds back the save can still
        /// reach the entity that will be written.
        /// </summary>
        public TAB_EFDContribuicoesM110M510 GravarCredito(MV_Ajustes ajustes, bool persisteEntidade)
        {
            try
            {
                var ajuste = new TAB_EFDContribuicoesM110M510();
                var tipoValidacao = TipoDeValidacao.Inclusao;

                if (ajustes.Edit)
                {
                    // An edit of a row that no longer exists stops here with a message asking the
                    // user to search again, before any field is copied.
                    ajuste = _db.TAB_EFDContribuicoesM110M510.Find(ajustes.Cod);
                    if (ajuste == null)
                        throw new RegraDeNegocioException("Ajuste não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacao = TipoDeValidacao.Alteracao;
                }

                ajuste.Tipo = ajustes.Tipo;
                ajuste.CodEmpresasMatriz = ajustes.CodEmpresasMatriz;
                // The year-month number comes from MV_Ajustes.AnoMes, so screen text such as
                // "052024" is stored as 202405.
                ajuste.AnoMes = ajustes.AnoMes;
                ajuste.IndicadorAjuste = ajustes.IndicadorAjuste;
                ajuste.CodigoCredito = ajustes.CodigoCredito;
                ajuste.CodigoAjuste = ajustes.CodigoAjuste;
                ajuste.NumeroDocumento = ajustes.NumeroDocumento;
                ajuste.DescricaoAjuste = ajustes.DescricaoAjuste;
                ajuste.Valor = ajustes.Valor;
                ajuste.DataReferencia = ajustes.DataReferencia;

                // Validation runs after the copy, so the rules check the new values; a failure
                // throws before the context is changed.
                ajuste.Validar(tipoValidacao, _db);

                // Marking the entity Modified makes the save write all of its columns, not only
                // the ones whose values changed.
                if (ajustes.Edit)
                    _db.Entry(ajuste).State = EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesM110M510.Add(ajuste);

                if (persisteEntidade)
                    _db.SaveChanges();

                return ajuste;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Same flow as GravarCredito, applied to the contribution table.
        /// </summary>
        public TAB_EFDContribuicoesM220M620 GravarContribuicao(MV_Ajustes ajustes, bool persisteEntidade)
        {
            try
            {
                var ajuste = new TAB_EFDContribuicoesM220M620();
                var tipoValidacao = TipoDeValidacao.Inclusao;

                if (ajustes.Edit)
                {
                    ajuste = _db.TAB_EFDContribuicoesM220M620.Find(ajustes.Cod);
                    if (ajuste == null)
                        throw new RegraDeNegocioException("Ajuste não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacao = TipoDeValidacao.Alteracao;
                }

                ajuste.Tipo = ajustes.Tipo;
                ajuste.CodEmpresasMatriz = ajustes.CodEmpresasMatriz;
                ajuste.AnoMes = ajustes.AnoMes;
                ajuste.IndicadorAjuste = ajustes.IndicadorAjuste;
                // Unlike the credit code, which is already an int, the contribution code arrives
                // as text and is converted to a byte here.
                ajuste.CodigoContribuicao = Evvavex.Util.ConversorHelper.Byte(ajustes.CodigoContribuicao);
                ajuste.CodigoAjuste = ajustes.CodigoAjuste;
                ajuste.NumeroDocumento = ajustes.NumeroDocumento;
                ajuste.DescricaoAjuste = ajustes.DescricaoAjuste;
                ajuste.Valor = ajustes.Valor;
                ajuste.DataReferencia = ajustes.DataReferencia;

                ajuste.Validar(tipoValidacao, _db);

                if (ajustes.Edit)
                    _db.Entry(ajuste).State = EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesM220M620.Add(ajuste);

                if (persisteEntidade)
                    _db.SaveChanges();

                return ajuste;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
