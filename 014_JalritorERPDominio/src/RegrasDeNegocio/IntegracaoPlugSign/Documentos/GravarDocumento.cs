/*
 * Saves an MV_Documento into TAB_AssinaturasEletronicasDocumentos. For Alteracao it finds the row
 * by ChaveDocumento and updates only Assinado and Arquivo. For Inclusao it looks up a row by
 * origin code and type, reusing it as an update when found, and copies every descriptive field. It
 * then validates with the resulting mode, marks the entity Modified or Added and saves in one
 * SaveChanges call. Only RegraDeNegocioException is caught and rewrapped; other exceptions
 * propagate unchanged.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos
{
    public class GravarDocumento
    {
        DataBaseEntities db;

        /// <summary>
        /// Uses the supplied context, or creates its own when none is given.
        /// </summary>
        public GravarDocumento(DataBaseEntities db = null)
        {

            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_AssinaturasEletronicasDocumentos Gravar(Entidades.MV_Documento documento, TipoDeValidacao tipoDeValidacao)
        {
            try
            {
                // For a mode other than Alteracao or Inclusao, this empty entity is what gets
                // validated and marked Added.
                var entidade = new TAB_AssinaturasEletronicasDocumentos();

                if (tipoDeValidacao == TipoDeValidacao.Alteracao)
                {
                    entidade = db.TAB_AssinaturasEletronicasDocumentos.FirstOrDefault(x => x.ChaveDocumento.Equals(documento.ChaveDocumento));
                    if (entidade == null)
                    {
                        throw new RegraDeNegocioException("Documento não encontrado.");
                    }

                    entidade.Assinado = documento.Assinado;
                    entidade.Arquivo = documento.Arquivo;
                }

                if (tipoDeValidacao == TipoDeValidacao.Inclusao)
                {
                    //verifica se a origem existe como documento, caso exista eu busco a entidade para que o entityframewoek consiga gravar
                    entidade = db.TAB_AssinaturasEletronicasDocumentos.FirstOrDefault(x => x.CodDocumentoOrigem == documento.CodDocumentoOrigem
                                                             && x.TipoDocumentoOrigem == documento.TipoDocumentoOrigem);

                    //caso exista altero o estado de operação para alteração
                    if (entidade != null)
                    {
                        // Switching the mode makes validation and the entity state treat a second
                        // inclusion for the same origin as an update, so no second row is added
                        // for that origin.
                        tipoDeValidacao = TipoDeValidacao.Alteracao;
                    }
                    else
                    {                        
                        entidade = new TAB_AssinaturasEletronicasDocumentos();
                    }

                    entidade.CodEmpresas = documento.CodEmpresas;
                    entidade.CodUsuarios = documento.CodUsuarios;
                    entidade.CodDocumentoOrigem = documento.CodDocumentoOrigem;
                    entidade.TipoDocumentoOrigem = documento.TipoDocumentoOrigem;
                    entidade.IdDocumento = documento.IdDocumento;
                    entidade.Descricao = documento.Descricao;
                    entidade.Assinado = documento.Assinado;
                    entidade.ChaveDocumento = documento.ChaveDocumento;
                    entidade.IdPasta = documento.IdPasta;
                    entidade.UrlDownload = documento.UrlDownload;
                    entidade.Arquivo = documento.Arquivo;
                }

                // Runs after all fields are set, using the possibly switched mode.
                entidade.Validar(tipoDeValidacao, db);

                if (tipoDeValidacao == TipoDeValidacao.Alteracao)
                    db.Entry(entidade).State = EntityState.Modified;
                else
                    db.Entry(entidade).State = EntityState.Added;

                db.SaveChanges();

                return entidade as TAB_AssinaturasEletronicasDocumentos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rewraps with the original exception as the inner one; the message is unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
