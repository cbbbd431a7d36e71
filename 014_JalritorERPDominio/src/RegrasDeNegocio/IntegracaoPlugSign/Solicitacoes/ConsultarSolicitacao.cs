/*
 * Reads the electronic-signature requests stored for documents and filters them by the code and
 * type of the record each document came from. Each query joins the requests table to the documents
 * table on ChaveDocumento, so a request whose document is absent never appears, then runs at once
 * through ToList. The variants differ in which origin codes count as related: the same record
 * only, invoices sharing a financial title's note, or agronomic recipes linked through note items.
 * The last method reduces the matching requests to one status and returns that status's enum
 * description, or an empty string.
 */
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.PlugSign;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes
{
    public class ConsultarSolicitacao
    {
        #region Atributos Locais/Globais
        /// <summary>
        /// Context shared by every query of the instance; whichever object created it is the one
        /// that owns it.
        /// </summary>
        DataBaseEntities db;
        #endregion

        /// <summary>
        /// Passing a context lets these reads run on the caller's context and see what it already
        /// tracks; without one, the instance creates its own.
        /// </summary>
        public ConsultarSolicitacao(Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new Jalritor.ERP.Dominio.Repositorio.DataBaseEntities();
        }


        /// <summary>
        /// Returns every request, signed or not, for documents whose origin matches both code and
        /// type, filling the request key, document key and IdDocumento.
        /// </summary>
        public List<MV_Solicitacao> ConsultaSolicitacoesOrigem(int codOrigem, TipoDocumentoOrigem origem)
        {
            var query = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Join(
                        db.TAB_AssinaturasEletronicasDocumentos,
                        sol => sol.ChaveDocumento,
                        doc => doc.ChaveDocumento,
                        (sol, doc) => new { sol, doc }
                     ).Where(
                        sol => sol.doc.CodDocumentoOrigem == codOrigem && sol.doc.TipoDocumentoOrigem == origem
                     ).Select(
                        sol => new MV_Solicitacao()
                        {
                            ChaveSolicitacaoAssinatura = sol.sol.ChaveSolicitacaoAssinatura,
                            ChaveDocumento = sol.sol.ChaveDocumento,
                            IdDocumento = sol.doc.IdDocumento
                        }
                     );

            return query.ToList();
        }

        /// <summary>
        /// Filters only by document key, with no join, so only ChaveSolicitacaoAssinatura is
        /// filled; requests in any status other than Assinado are kept.
        /// </summary>
        public List<MV_Solicitacao> ConsultaSolicitacoesNaoAssinadas(string chaveDocumento)
        {
            var selecSolicitacoesNaoAssinadas = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Where(sol => sol.ChaveDocumento == chaveDocumento && sol.Status != StatusAssinatura.Assinado).Select(sol => new MV_Solicitacao()
            {
                ChaveSolicitacaoAssinatura = sol.ChaveSolicitacaoAssinatura
            });

            return selecSolicitacoesNaoAssinadas.ToList();
        }

        /// <summary>
        /// Widens the origin match to sibling financial titles: the subquery takes the CodNotas of
        /// the title whose Cod is codOrigem and accepts documents from any title with that same
        /// CodNotas. For example, if title 10 has CodNotas 5 and titles 11 and 12 also have
        /// CodNotas 5, unsigned requests from origins 10, 11 and 12 are all returned. The enum
        /// casts compare type and status by their numeric values.
        /// </summary>
        public List<MV_Solicitacao> ConsultaSolicitacoesNaoAssinadasDuplicatas(int codOrigem, TipoDocumentoOrigem tipoDocumentoOrigem)
        {
            var query = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Join(
                        db.TAB_AssinaturasEletronicasDocumentos,
                        sol => sol.ChaveDocumento,
                        doc => doc.ChaveDocumento,
                        (sol, doc) => new { sol, doc }
                     ).Where(
                        sol => ((int)sol.doc.TipoDocumentoOrigem) == ((int)tipoDocumentoOrigem) && ((int)sol.sol.Status) != ((int)StatusAssinatura.Assinado) &&
                        ((sol.doc.CodDocumentoOrigem == codOrigem) || db.TAB_FinanceiroTitulos.Where(tit => tit.CodNotas == db.TAB_FinanceiroTitulos.Where(t => t.Cod == codOrigem).Select(t => t.CodNotas).FirstOrDefault()).Select(tit => tit.Cod).Contains(sol.doc.CodDocumentoOrigem))
                     ).Select(
                        sol => new MV_Solicitacao()
                        {
                            ChaveSolicitacaoAssinatura = sol.sol.ChaveSolicitacaoAssinatura
                        }
                     );

            return query.ToList();
        }

        /// <summary>
        /// Widens the match to recipes that share a note with recipe codOrigem: the inner join
        /// collects the CodNotas of note items whose Receituario equals that recipe's
        /// NumeroReceita, and the outer join accepts any recipe Cod with an item on one of those
        /// notes. Distinct collapses repeated request keys in the returned list.
        /// </summary>
        public List<MV_Solicitacao> ConsultaSolicitacoesNaoAssinadasReceituarios(int codOrigem, TipoDocumentoOrigem tipoDocumentoOrigem)
        {
            var query = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Join(
                        db.TAB_AssinaturasEletronicasDocumentos,
                        sol => sol.ChaveDocumento,
                        doc => doc.ChaveDocumento,
                        (sol, doc) => new { sol, doc }
                     ).Where(
                        sol => ((int)sol.doc.TipoDocumentoOrigem) == ((int)tipoDocumentoOrigem) && ((int)sol.sol.Status) != ((int)StatusAssinatura.Assinado)
                        &&
                        ((sol.doc.CodDocumentoOrigem == codOrigem)
                        ||
                        db.agrotoxico_TAB_ReceitaAgronomica.Join(
                             db.TAB_NotasItens,
                             ra => ra.NumeroReceita,
                             it => it.Receituario,
                             (ra, it) => new { ra, it }
                         ).Where(receitaItem => db.agrotoxico_TAB_ReceitaAgronomica.Join(
                                db.TAB_NotasItens,
                                raInner => raInner.NumeroReceita,
                                itInner => itInner.Receituario,
                                (raInner, itInner) => new { raInner, itInner }
                            ).Where(receitaItemInner => receitaItemInner.raInner.Cod == codOrigem).Select(receitaItemInner => receitaItemInner.itInner.CodNotas).Contains(receitaItem.it.CodNotas)
                         ).Select(receitaItem => receitaItem.ra.Cod).Contains(sol.doc.CodDocumentoOrigem))

                     ).Select(
                        sol => new MV_Solicitacao()
                        {
                            ChaveSolicitacaoAssinatura = sol.sol.ChaveSolicitacaoAssinatura
                        }
                     ).Distinct();

            return query.ToList();
        }

        /// <summary>
        /// Returns requests in any status, since no status filter is applied, for documents typed
        /// NotaFiscalItem or ReceitaAgronomica. codOrigem is read both as a note code and as a
        /// recipe code. A document matches when its origin equals codOrigem, or is a recipe
        /// attached to items of note codOrigem, or is recipe codOrigem itself, or is a note
        /// containing an item for recipe codOrigem.
        /// </summary>
        public List<MV_Solicitacao> ConsultaSolicitacoesReceituarios(int codOrigem, TipoDocumentoOrigem tipoDocumentoOrigem)
        {
            var query = db.TAB_AssinaturasEletronicasDocumentos.Join(
                        db.TAB_AssinaturasEletronicasDocumentosSolicitacoes,
                        doc => doc.ChaveDocumento,
                        sol => sol.ChaveDocumento,
                        (doc, sol) => new { doc, sol }
                     ).Where(
                        sol => ((int)sol.doc.TipoDocumentoOrigem == (int)TipoDocumentoOrigem.NotaFiscalItem || (int)sol.doc.TipoDocumentoOrigem == (int)TipoDocumentoOrigem.ReceitaAgronomica)
                        &&
                        ((sol.doc.CodDocumentoOrigem == codOrigem) ||
                        db.TAB_NotasItens.Join(
                            db.agrotoxico_TAB_ReceitaAgronomica,
                            it => it.Receituario,
                            ra => ra.NumeroReceita,
                            (it, ra) => new { it, ra }
                        ).Where(itemReceita => itemReceita.it.CodNotas == codOrigem || itemReceita.ra.Cod == codOrigem).Select(itemReceita => itemReceita.ra.Cod).Contains(sol.doc.CodDocumentoOrigem) ||
                        db.TAB_NotasItens.Join(
                            db.agrotoxico_TAB_ReceitaAgronomica,
                            it => it.Receituario,
                            ra => ra.NumeroReceita,
                            (it, ra) => new { it, ra }
                        ).Where(itemReceita => itemReceita.ra.Cod == codOrigem).Select(itemReceita => itemReceita.it.CodNotas).Contains(sol.doc.CodDocumentoOrigem)
                        ))

                        .Select(
                        sol => new MV_Solicitacao()
                        {
                            ChaveSolicitacaoAssinatura = sol.sol.ChaveSolicitacaoAssinatura
                        }
                     );

            return query.ToList();
        }

        /// <summary>
        /// Grouping on the constant 1 puts all matching requests in a single group so Max can run
        /// over them. The status with the highest enum value wins, so the order of the
        /// StatusAssinatura values decides which status is reported.
        /// </summary>
        public string RetornaUltimoStatusSolicitacoes(int codOrigem, TipoDocumentoOrigem origem)
        {
            //verifica se ainda existe alguma solicitação pendente ou então a ultima solicitação emitida na verificação de status
            var selecSolDoc = db.TAB_AssinaturasEletronicasDocumentos.Join(
                         db.TAB_AssinaturasEletronicasDocumentosSolicitacoes,
                         doc => doc.ChaveDocumento,
                         sol => sol.ChaveDocumento,
                         (doc, sol) => new { doc, sol }
                      ).Where(
                         sol => sol.doc.CodDocumentoOrigem == codOrigem && sol.doc.TipoDocumentoOrigem == origem
                      ).GroupBy(h => 1, h => h.sol).Select(g => new MV_Solicitacao()
                      {
                          Status = g.Max(x => x.Status)
                      }
                      ).FirstOrDefault();

            // FirstOrDefault gives null when no request matches, which skips the switch.
            if (selecSolDoc != null)
            {
                switch (selecSolDoc.Status)
                {
                    case StatusAssinatura.PendenteEnvio:
                        // Each case passes its own enum member with the true flag to EnumHelper,
                        // so the returned text is that helper's description for the status.
                        return EnumHelper.RetornaDescricaoDoEnumerado(StatusAssinatura.PendenteEnvio, true);
                    case StatusAssinatura.Enviado:
                        return EnumHelper.RetornaDescricaoDoEnumerado(StatusAssinatura.Enviado, true);
                    case StatusAssinatura.Assinado:
                        return EnumHelper.RetornaDescricaoDoEnumerado(StatusAssinatura.Assinado, true);
                    case StatusAssinatura.RequerAtencao:
                        return EnumHelper.RetornaDescricaoDoEnumerado(StatusAssinatura.RequerAtencao, true);
                }
            }

            // Reached when nothing matches, or when the highest status is not one of the four
            // cases above.
            return String.Empty;
        }
    }
}
