/*
 * Saves a signature request row, either by inserting a new one from an MV_Solicitacao or by
 * updating an existing one found by its request key. Edicao changes only the status and the
 * last-change time. Incluir copies every field and parses the text dates. The entity is then
 * validated for the same operation, marked Modified or Added, saved and returned.
 */
using System;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes
{
    public class GravarSolicitacao
    {
        private DataBaseEntities db;

        public GravarSolicitacao(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public ModelERP.TAB_AssinaturasEletronicasDocumentosSolicitacoes Gravar(MV_Solicitacao solicitacao, TipoDeValidacao tipoDeValidacao)
        {
            try
            {
                // Starts as a new entity; Edicao replaces it with the stored row, and any type
                // other than Edicao ends with this object marked Added.
                ModelERP.TAB_AssinaturasEletronicasDocumentosSolicitacoes solicitacaoAssinaturaEletronica = new ModelERP.TAB_AssinaturasEletronicasDocumentosSolicitacoes();

                if (tipoDeValidacao == TipoDeValidacao.Edicao)
                {
                    // Matches on the signature request key, not the primary key; if that key
                    // appears more than once, the first row returned is used.
                    solicitacaoAssinaturaEletronica = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.FirstOrDefault(x => x.ChaveSolicitacaoAssinatura.Equals(solicitacao.ChaveSolicitacaoAssinatura));

                    if (solicitacaoAssinaturaEletronica == null)
                    {
                        throw new RegraDeNegocioException("Solicitação não encontrada.");
                    }

                    //atualizar somente o status da solicitação, pois os outros campos não são retornados na função de listagem e podera gravar como NULL.

                    solicitacaoAssinaturaEletronica.Status = solicitacao.Status;
                    // Uses the local clock, whereas Incluir takes the last-change time from the
                    // caller.
                    solicitacaoAssinaturaEletronica.DataUltimaAlteracao = DateTime.Now;
                }

                if (tipoDeValidacao == TipoDeValidacao.Incluir)
                {
                    solicitacaoAssinaturaEletronica.IdSolicitacaoAssinatura = solicitacao.IdSolicitacaoAssinatura;
                    solicitacaoAssinaturaEletronica.ChaveSolicitacaoAssinatura = solicitacao.ChaveSolicitacaoAssinatura;
                    solicitacaoAssinaturaEletronica.ChaveDocumento = solicitacao.ChaveDocumento;
                    // Joining a one-element array returns that element unchanged, except that a
                    // null becomes an empty string.
                    solicitacaoAssinaturaEletronica.Destinatarios = string.Join(",", new string[] { solicitacao.Destinatarios });
                    if (solicitacao.DataVencimento == null)
                    {                        
                        solicitacaoAssinaturaEletronica.DataVencimento = null;
                    }
                    else
                    {
                        // DateTime.Parse follows the current culture and throws FormatException on
                        // unreadable text; that exception is not a RegraDeNegocioException, so it
                        // escapes the catch below unwrapped.
                        solicitacaoAssinaturaEletronica.DataVencimento = DateTime.Parse(solicitacao.DataVencimento);
                    }
                    // Unlike DataVencimento, these two dates have no null check, so a null value
                    // makes Parse throw ArgumentNullException.
                    solicitacaoAssinaturaEletronica.DataEnvio = DateTime.Parse(solicitacao.DataEnvio);
                    solicitacaoAssinaturaEletronica.DataUltimaAlteracao = DateTime.Parse(solicitacao.DataUltimaAlteracao);
                    solicitacaoAssinaturaEletronica.Status = solicitacao.Status;
                }
                                
                // Validation sees the filled entity before it is attached, so for Incluir it
                // checks the copied values.
                solicitacaoAssinaturaEletronica.Validar(tipoDeValidacao, db);

                if (tipoDeValidacao == TipoDeValidacao.Edicao)
                {
                    db.Entry(solicitacaoAssinaturaEletronica).State = EntityState.Modified;
                }
                else
                {
                    db.Entry(solicitacaoAssinaturaEletronica).State = EntityState.Added;
                }

                db.SaveChanges();

                return solicitacaoAssinaturaEletronica;
            }
            catch (RegraDeNegocioException rne)
            {
                // Only business-rule exceptions are caught here; the new exception keeps the
                // message and wraps the original as its inner exception.
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
