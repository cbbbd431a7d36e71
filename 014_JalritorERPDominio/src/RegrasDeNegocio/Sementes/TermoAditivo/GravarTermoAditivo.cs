/*
 * Saves an additive term from the screen model into TAB_SementesTermoAditivo, creating or updating
 * it on the given context. A positive Cod loads the stored term and keeps its NumeroAditivo.
 * Otherwise at least one lot is required, and a new number is drawn for the company and year. Each
 * lot row is built by GravarTermoAditivoLotes on the same context. The term is then validated,
 * tracked as modified or added, and saved only when asked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo
{
    public class GravarTermoAditivo
    {
        private readonly DataBaseEntities _db;
        public GravarTermoAditivo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        /// <summary>
        /// With persisteEntidade false, nothing is written to the database. The caller must call
        /// SaveChanges on the same context so that the term and its lot rows commit together.
        /// </summary>
        public TAB_SementesTermoAditivo Gravar(MV_TermoAditivo mvTermoAditivo, bool persisteEntidade)
        {
            var termoAditivo = new TAB_SementesTermoAditivo();

            var tipoValidacao = TipoDeValidacao.Inclusao;

            try
            {
                int numeroAditivo;
                // The edit path reads the stored number, so editing never changes NumeroAditivo.
                // For example, term 42 with NumeroAditivo 7 keeps 7 whatever the model holds.
                if (mvTermoAditivo.Cod > 0)
                {
                    termoAditivo = _db.TAB_SementesTermoAditivo.Find(mvTermoAditivo.Cod);
                    if (termoAditivo == null)
                    {
                        throw new RegraDeNegocioException("Termo Aditivo não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    }
                    numeroAditivo = termoAditivo.NumeroAditivo;
                    tipoValidacao = TipoDeValidacao.Edicao;
                }
                else
                {
                    // This lot check runs only for a new term; an edit may be saved with an empty
                    // lot list.
                    if (mvTermoAditivo.Lotes.Count == 0)
                    {
                        throw new RegraDeNegocioException("Não é possivel gravar sem antes selecionar um lote!");
                    }
                    // The next number comes from the document numbering for this term type, scoped
                    // by CodEmpresas and AnoAditivo. A new number is drawn only when no stored
                    // term exists.
                    numeroAditivo = new NumeracaoDocumentos.PesquisaNumeracaoDocumentos(_db).ProximoNumero(NumeracaoDocumentos.TipoNumeracaoDocumento.TAB_SementesTermoAditivo_NumeroTermo, mvTermoAditivo.CodEmpresas, mvTermoAditivo.AnoAditivo);
                }

                termoAditivo.Cod = mvTermoAditivo.Cod;
                termoAditivo.CodEmpresas = mvTermoAditivo.CodEmpresas;
                termoAditivo.CodProdutos = mvTermoAditivo.CodProdutos;
                termoAditivo.TipoAditivo = mvTermoAditivo.TipoAditivo;
                termoAditivo.InformacoesTratamento = mvTermoAditivo.InformacoesTratamento;
                termoAditivo.IdentificacaoEmpresa = mvTermoAditivo.IdentificacaoEmpresa;
                termoAditivo.TipoTermoAditivo = mvTermoAditivo.TipoTermoAditivo;
                termoAditivo.NumeroTermo = mvTermoAditivo.NumeroTermo;
                termoAditivo.AnoTermo = mvTermoAditivo.AnoTermo;
                termoAditivo.DataTermo = mvTermoAditivo.DataTermo;
                termoAditivo.Certificado = mvTermoAditivo.Certificado;
                termoAditivo.DataCertificado = mvTermoAditivo.DataCertificado;
                termoAditivo.CodTecnicoResponsavel = mvTermoAditivo.CodTecnicoResponsavel;
                termoAditivo.AnoAditivo = mvTermoAditivo.AnoAditivo;
                termoAditivo.NumeroAditivo = numeroAditivo;
                termoAditivo.SafraSementesImpressao = mvTermoAditivo.SafraSementesImpressao;
                termoAditivo.Observacao = mvTermoAditivo.Observacao;
                // Each lot row is added to the context by GravarTermoAditivoLotes and also to the
                // term's collection. Entity Framework then links the row to the term when it
                // saves.
                foreach (var mvLotes in mvTermoAditivo.Lotes)
                {
                    termoAditivo.TAB_SementesTermoAditivoLotes.Add(new TermoAditivoLotes.GravarTermoAditivoLotes(_db).Gravar(mvLotes, false, mvTermoAditivo.TipoAditivo));
                }

                // Validation is told whether this is an insert or an edit. It runs before the term
                // is attached, so a failure leaves the term untracked.
                termoAditivo.Validar(tipoValidacao, _db);

                if (tipoValidacao.Equals(TipoDeValidacao.Edicao)) _db.Entry(termoAditivo).State = EntityState.Modified;
                else _db.TAB_SementesTermoAditivo.Add(termoAditivo);

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }
                return termoAditivo;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped, keeping the message with the
                // original as inner exception. Other exceptions propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
