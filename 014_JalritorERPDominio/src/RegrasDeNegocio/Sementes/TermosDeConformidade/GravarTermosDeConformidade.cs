/*
 * Inserts or updates a conformity term from its view model. On insert it takes the next Numero for
 * the company and year from PesquisaNumeracaoDocumentos and creates one lote per entry in Lotes
 * through GravarTermosDeConformidadeLotes. On update it reloads the stored term, keeps its Numero
 * and leaves the lotes untouched. All work shares one context, so the term and its lotes go in one
 * SaveChanges when persisteEntidade is true. Otherwise they stay pending for the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class GravarTermosDeConformidade
    {
        DataBaseEntities _db;

        public GravarTermosDeConformidade(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns the tracked entity. Its Cod is only filled by the database after a save.
        /// </summary>
        public TAB_SementesTermosConformidade Gravar(MV_TermosConformidade mvSementesTermosConformidade, bool persisteEntidade)
        {
            try
            {
                TAB_SementesTermosConformidade termoConformidade = new TAB_SementesTermosConformidade();
                var tipoValidacao = TipoDeValidacao.Insert;
                var numero = 0;
                // Edit chooses the path. Edit true with an unknown Cod throws
                // RegraDeNegocioException before any field is changed.
                if (mvSementesTermosConformidade.Edit)
                {
                    termoConformidade = _db.TAB_SementesTermosConformidade.Find(mvSementesTermosConformidade.Cod);
                    if (termoConformidade == null)
                        throw new RegraDeNegocioException("Termo de Conformidade não encontrado para ser editado.");

                    // An edit never renumbers the term. The number shown to users stays fixed
                    // after creation.
                    numero = termoConformidade.Numero;
                    tipoValidacao = TipoDeValidacao.Update;
                }
                else
                {
                    termoConformidade = new TAB_SementesTermosConformidade();
                    // Numbering is scoped by company and AnoTermo. The number is taken before
                    // validation, so a failed validation still runs this lookup.
                    numero = new PesquisaNumeracaoDocumentos(_db).ProximoNumero(TipoNumeracaoDocumento.TAB_SementesTermosConformidade_Numero, mvSementesTermosConformidade.CodEmpresas, mvSementesTermosConformidade.AnoTermo);
                }

                termoConformidade.CodEmpresas = mvSementesTermosConformidade.CodEmpresas;
                termoConformidade.CodProdutos = mvSementesTermosConformidade.CodProdutos;
                termoConformidade.CodClientesLaboratorio = mvSementesTermosConformidade.CodClientesLaboratorio;
                termoConformidade.CodClientesTecnicoResponsavel = mvSementesTermosConformidade.CodClientesTecnicoResponsavel;
                termoConformidade.CodUsuariosCriacao = mvSementesTermosConformidade.CodUsuariosCriacao;
                termoConformidade.SafraLote = mvSementesTermosConformidade.SafraLote;
                termoConformidade.SafraInformativaTermo = mvSementesTermosConformidade.SafraInformativaTermo;
                termoConformidade.Numero = numero;
                termoConformidade.DataCriacao = mvSementesTermosConformidade.DataCriacao;
                termoConformidade.Arquivo = mvSementesTermosConformidade.Arquivo;
                termoConformidade.AssinadoDigitalmente = mvSementesTermosConformidade.AssinadoDigitalmente;
                termoConformidade.AnoTermo = mvSementesTermosConformidade.AnoTermo;

                // Runs after all fields are copied, so the rules see the final values. Update
                // validation also applies to edited records.
                termoConformidade.Validar(tipoValidacao, _db);

                if (mvSementesTermosConformidade.Edit)
                    _db.Entry(termoConformidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_SementesTermosConformidade.Add(termoConformidade);

                // Lotes is only read on insert, so entries sent with an edit are ignored. Each
                // lote references the new term object rather than its Cod, which is not assigned
                // yet.
                if (!mvSementesTermosConformidade.Edit && mvSementesTermosConformidade.Lotes.Count > 0)
                {
                    foreach (var lote in mvSementesTermosConformidade.Lotes)
                    {
                        MV_TermosConformidadeLotes mvLote = new MV_TermosConformidadeLotes
                        {
                            TAB_SementesTermosConformidade = termoConformidade,
                            Lote = lote.Lote
                        };
                        var loteServico = new GravarTermosDeConformidadeLotes(_db).Gravar(mvLote, false);
                        _db.TAB_SementesTermosConformidadeLotes.Add(loteServico);
                    }
                }

                if (persisteEntidade)
                    _db.SaveChanges();

                return termoConformidade;
            }
            catch (RegraDeNegocioException exception)
            {
                // Rethrows business-rule errors with the same message and keeps the original as
                // the inner exception. Other exceptions pass through unchanged.
                throw new RegraDeNegocioException($"{exception.Message}", exception);
            }
        }
    }
}
