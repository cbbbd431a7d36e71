/*
 * Inserts or updates one guide-document link. It first resolves the guide entity. If no guide
 * object came in but CodICMGuias is positive, it looks the guide up through PesquisarGuiaICMS,
 * which throws when the guide is missing. Otherwise it uses the object it was given, which may be
 * null. It then copies the key fields, validates and adds or marks the row modified, saving only
 * on request.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Data.Entity;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class GravarGuiaICMSDocumentos
    {
        private DataBaseEntities _db;
        public GravarGuiaICMSDocumentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ICMGuiasDocumentos Gravar(GuiaICMSDocumentos documento, bool persisteEntidade)
        {
            try
            {
                TAB_ICMGuias entidadeGuia = null;
                // For example, a null TAB_ICMGuias with CodICMGuias 5 loads guide 5. A null
                // TAB_ICMGuias with CodICMGuias null or 0 leaves entidadeGuia null.
                if (documento.TAB_ICMGuias == null && documento.CodICMGuias > 0)
                    entidadeGuia = new PesquisarGuiaICMS(_db).Pesquisar(documento.CodICMGuias.Value);
                else
                {
                    entidadeGuia = documento.TAB_ICMGuias;
                }

                TAB_ICMGuiasDocumentos entidade = new TAB_ICMGuiasDocumentos();
                Jalritor.Util.TipoDeValidacao estadoValidacao = Util.TipoDeValidacao.Insercao;

                // Edit requires Cod to name an existing link; otherwise the method throws before
                // any field is touched.
                if (documento.Edit)
                {
                    entidade = _db.TAB_ICMGuiasDocumentos.Find(documento.Cod);
                    if (entidade == null)
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Documento referenciando não foi encontrado, não foi possível realizar a atualização.");

                    estadoValidacao = Util.TipoDeValidacao.Atualizacao;
                }

                entidade.CodICMGuias = documento.CodICMGuias;
                entidade.CodNotas = documento.CodNotas;
                entidade.ValorAjuste = documento.ValorAjuste;
                entidade.CodUsuarios = documento.CodUsuarios;

                // This is set after CodICMGuias, so for an unsaved guide the navigation object
                // carries the relationship that a key cannot.
                entidade.TAB_ICMGuias = entidadeGuia;

                entidade.Validar(estadoValidacao, _db);

                if (documento.Edit)
                {
                    _db.Entry(entidade).State = EntityState.Modified;
                }
                else
                    _db.TAB_ICMGuiasDocumentos.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException rEx)
            {
                // Only business-rule exceptions are rewrapped with the same message. Any other
                // exception propagates unchanged.
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(rEx.Message, rEx);
            }
        }
    }
}
