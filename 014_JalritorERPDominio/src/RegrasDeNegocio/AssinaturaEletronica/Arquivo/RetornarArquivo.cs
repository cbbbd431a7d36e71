/*
 * Returns the file bytes of the signature document linked to an origin record. The copy stored on
 * the document is used when there is one. Otherwise the file is downloaded by the document key
 * with the token from ConsultarConfiguracoes, and a non-empty download is saved back onto the
 * document so later calls read it locally. A missing document or any exception gives null.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Arquivo
{
    public class RetornarArquivo
    {
        /// <summary>
        /// The same context is passed to every helper, so the query, the download and the save
        /// share one unit of work.
        /// </summary>
        DataBaseEntities db;
        public RetornarArquivo(DataBaseEntities db = null)
        {
            if (db is not null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public byte[] RetornaArquivoBytes(int codOrigem, Enumerados.TipoDocumentoOrigem origem)
        {
            try
            {
                MV_Documento doc = new ConsultarDocumento(db).ConsultarDocumentoArquivo(codOrigem, origem);

                if (doc is null)
                    return null;

                if (doc.Arquivo is null)
                {
                    string token = new ConsultarConfiguracoes(db).RetornaTokenChaveDocumento(doc.ChaveDocumento);

                    var arquivo = new BaixarDocumento(db).Baixar(doc.ChaveDocumento, token);
                    if (arquivo != null && arquivo.Length > 0)
                    {
                        doc.Arquivo = arquivo;
                        new GravarDocumento(db).Gravar(doc, TipoDeValidacao.Alterar);
                    }
                    // The download is returned even when it is null or empty; only a non-empty one
                    // is stored.
                    return arquivo;
                }

                return doc.Arquivo;
            }
            catch (Exception)
            {

                return null;
            }
            
        }
    }
}
