/*
 * Looks up electronic-signature document records, mostly from the local database and in one method
 * from the remote signing service. Most queries select document rows by origin code and origin
 * type. Some also join signing requests, financial titles, invoices, invoice items or agronomic
 * prescriptions, and each result is projected into the lightweight document model. All database
 * queries share the one context held in the field, which is set up in the constructor. Single-row
 * lookups return null or zero when nothing matches, and list lookups return an empty list.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Integracoes.PlugSign.Documentos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos
{
    public class ConsultarDocumento
    {
        #region Atributos

        /// <summary>
        /// Context used by every query in this class. It is either supplied by the caller or
        /// created by the constructor.
        /// </summary>
        private DataBaseEntities db;

        #endregion Atributos

        #region Construtores 

        public ConsultarDocumento(DataBaseEntities db)
        {
            // A null argument makes the class create and hold its own context. A supplied context
            // lets these queries run in the caller's unit of work.
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        #endregion Construtores

        #region Métodos

        /// <summary>
        /// Asks the remote signing service for the current state of a document, using the document
        /// key and the caller's access token.
        /// </summary>
        public Documento Consultar(string chaveDocumento, string token)
        {
            try
            {
                // A new service client is created on every call, so no client state is kept
                // between calls.
                return new PlugSign().ConsultarDocumento(chaveDocumento, token);
            }
            catch (Exception e)
            {
                // Any failure is rethrown as a business-rule exception. It carries the original
                // message, but its inner exception is the original's inner exception, not the
                // caught exception itself.
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        public MV_Documento ConsultarDocumentoArquivo(int codOrigem, TipoDocumentoOrigem origem)
        {
            // FirstOrDefault with no ordering returns the first matching row the database yields,
            // or null when there is none.
            var doc = (from documentos in db.TAB_AssinaturasEletronicasDocumentos
                       where documentos.CodDocumentoOrigem == codOrigem &&
                             documentos.TipoDocumentoOrigem == origem
                       select new MV_Documento
                       {
                           // Only the key, the signed flag and the stored file are filled in.
                           // Every other field of the model keeps its default.
                           ChaveDocumento = documentos.ChaveDocumento,
                           Assinado = documentos.Assinado,
                           Arquivo = documentos.Arquivo
                       }).FirstOrDefault();

            return doc;
        }

        public List<MV_Documento> ConsultarDocumentosOrigem(int codOrigem, TipoDocumentoOrigem origem)
        {
            // The inner join leaves out documents with no signing request. A document with several
            // requests appears once per request, each time with a different request code.
            var documentos = (from solicitacao in db.TAB_AssinaturasEletronicasDocumentosSolicitacoes
                              join documento in db.TAB_AssinaturasEletronicasDocumentos on
                              solicitacao.ChaveDocumento equals documento.ChaveDocumento
                              where documento.CodDocumentoOrigem == codOrigem &&
                                    documento.TipoDocumentoOrigem == origem
                              select new MV_Documento
                              {
                                  IdDocumento = documento.IdDocumento,
                                  CodSolicitacaoAssinatura = solicitacao.Cod,
                                  ChaveDocumento = documento.ChaveDocumento,
                              }).ToList();

            return documentos;
        }

        public MV_Documento RetornaDocumentoOrigem(int codOrigem, TipoDocumentoOrigem origem)
        {
            // Same filter as the file lookup, but it returns the identifier and description
            // instead of the file. The result is null when nothing matches.
            var doc = (from documentos in db.TAB_AssinaturasEletronicasDocumentos
                       where documentos.CodDocumentoOrigem == codOrigem && documentos.TipoDocumentoOrigem == origem
                       select new MV_Documento
                       {
                           IdDocumento = documentos.IdDocumento,
                           ChaveDocumento = documentos.ChaveDocumento,
                           Descricao = documentos.Descricao
                       }).FirstOrDefault();
            return doc;
        }

        public string RetornaChaveDocumento(int codOrigem, TipoDocumentoOrigem origem)
        {
            // Returns null when no document exists for the origin.
            var chave = (from documentos in db.TAB_AssinaturasEletronicasDocumentos
                         where documentos.CodDocumentoOrigem == codOrigem && documentos.TipoDocumentoOrigem == origem
                         select documentos.ChaveDocumento).FirstOrDefault();
            return chave;
        }

        /// <summary>
        /// For example, if invoice 50 has titles 7 and 8, duplicate documents of this company whose
        /// origin is 7, 8 or 50 are returned. The join with invoices means only titles whose
        /// invoice row exists are counted.
        /// </summary>
        public List<MV_Documento> ConsultaDocumentosAssinaturEletronicaDuplicatas(int codOrigem, int codEmpresa)
        {
            // Only Duplicatas and DuplicatasNF documents match. A document matches when its origin
            // code is codOrigem itself or any title belonging to invoice codOrigem.
            List<MV_Documento> retornaDocInfo = (from documento in db.TAB_AssinaturasEletronicasDocumentos
                                                 where (documento.TipoDocumentoOrigem == TipoDocumentoOrigem.Duplicatas
                                                    || documento.TipoDocumentoOrigem == TipoDocumentoOrigem.DuplicatasNF)
                                                 && documento.CodEmpresas == codEmpresa
                                                 && ((from tit in db.TAB_FinanceiroTitulos
                                                      join nt in db.TAB_Notas on tit.CodNotas equals nt.Cod
                                                      where tit.CodNotas == codOrigem
                                                      select tit.Cod).Contains(documento.CodDocumentoOrigem)
                                                    || documento.CodDocumentoOrigem == codOrigem)
                                                 select new MV_Documento
                                                 {
                                                     // Only the origin code and origin type are
                                                     // projected, so callers get which origins have
                                                     // documents, not the documents themselves.
                                                     CodDocumentoOrigem = documento.CodDocumentoOrigem,
                                                     TipoDocumentoOrigem = documento.TipoDocumentoOrigem
                                                 }).ToList();

            return retornaDocInfo;
        }

        /// <summary>
        /// Prescriptions are tied to invoice items by matching the item's prescription field
        /// against the prescription number, not its code.
        /// </summary>
        public List<MV_Documento> ConsultaDocumentosAssinaturEletronicaReceituario(int codOrigem, int codEmpresa)
        {
            // Only Receituarios and ReceituariosNF documents match. A document matches in three
            // ways: its origin is a prescription linked through an invoice item, where the item's
            // invoice or the prescription is codOrigem; its origin is the invoice of an item tied
            // to prescription codOrigem; or its origin code equals codOrigem.
            List<MV_Documento> retornaDocInfo = (from documento in db.TAB_AssinaturasEletronicasDocumentos
                                                 where (documento.TipoDocumentoOrigem == TipoDocumentoOrigem.Receituarios
                                                    || documento.TipoDocumentoOrigem == TipoDocumentoOrigem.ReceituariosNF)
                                                 && documento.CodEmpresas == codEmpresa
                                                 && ((from it in db.TAB_NotasItens
                                                      join ra in db.agrotoxico_TAB_ReceitaAgronomica on it.Receituario equals ra.NumeroReceita
                                                      where it.CodNotas == codOrigem || ra.Cod == codOrigem
                                                      select ra.Cod).Contains(documento.CodDocumentoOrigem)
                                                    || (from it in db.TAB_NotasItens
                                                        join ra in db.agrotoxico_TAB_ReceitaAgronomica on it.Receituario equals ra.NumeroReceita
                                                        where ra.Cod == codOrigem
                                                        select it.CodNotas).Contains((int?)documento.CodDocumentoOrigem)
                                                    || documento.CodDocumentoOrigem == codOrigem)
                                                 select new MV_Documento
                                                 {
                                                     // Unlike the duplicates query, this projection also
                                                     // returns the key, identifier and description of
                                                     // each matching document.
                                                     CodDocumentoOrigem = documento.CodDocumentoOrigem,
                                                     TipoDocumentoOrigem = documento.TipoDocumentoOrigem,
                                                     ChaveDocumento = documento.ChaveDocumento,
                                                     IdDocumento = documento.IdDocumento,
                                                     Descricao = documento.Descricao
                                                 }).ToList();

            return retornaDocInfo;
        }

        public int ConsultaCodDocumentoOrigemChaveDocumento(string chaveDocumento)
        {
            // The join with signing requests means a document that has no request is not found. In
            // that case, as when no document has the key, the result is 0.
            var cod = (from documento in db.TAB_AssinaturasEletronicasDocumentos
                       join sol in db.TAB_AssinaturasEletronicasDocumentosSolicitacoes on documento.ChaveDocumento equals sol.ChaveDocumento
                       where documento.ChaveDocumento == chaveDocumento
                       select documento.CodDocumentoOrigem).FirstOrDefault();

            return cod;
        }

        public int? RetornaCodNotasDuplicatas(string chaveDocumento)
        {
            // Only documents of the Duplicatas type are considered, not DuplicatasNF. The
            // document's origin code is read as a financial title, and the invoice code of that
            // title is returned.
            var cod = (from d in db.TAB_AssinaturasEletronicasDocumentos
                       join t in db.TAB_FinanceiroTitulos on d.CodDocumentoOrigem equals t.Cod
                       where d.TipoDocumentoOrigem == TipoDocumentoOrigem.Duplicatas && d.ChaveDocumento == chaveDocumento
                       select t.CodNotas
                       ).FirstOrDefault();

            // Null when nothing matches or when the matched title has no invoice.
            return cod;
        }

        #endregion Métodos
    }
}
