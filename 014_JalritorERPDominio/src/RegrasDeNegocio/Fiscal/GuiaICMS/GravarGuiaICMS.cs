/*
 * Inserts or updates a guide from a GuiaICMS. For an update it loads the row by Cod and throws if
 * it is missing. For an insert it starts from a new TAB_ICMGuias. It copies every field except
 * Cod, so a stored guide's key never changes. Only on insert does it create document rows. Each
 * one is built with TAB_ICMGuias set to the new, unsaved guide and passed to
 * GravarGuiaICMSDocumentos on the same context without saving. This lets the guide and its
 * documents be committed by one SaveChanges. Validation runs after all fields and documents are
 * set, and before the entity is added or marked modified.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Data.Entity;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class GravarGuiaICMS
    {
        private DataBaseEntities _db;
        /// <summary>
        /// A shared context lets this call's changes join a larger unit of work, such as the one
        /// built by the document writer.
        /// </summary>
        public GravarGuiaICMS(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ICMGuias Gravar(Entidades.GuiaICMS guia, bool persisteEntidade)
        {
            try
            {
                TAB_ICMGuias entidade = new TAB_ICMGuias();
                // Insercao stays the mode unless the Edit branch below switches it to Atualizacao,
                // so Validar learns which operation it is checking.
                Jalritor.Util.TipoDeValidacao estadoValidacao = Util.TipoDeValidacao.Insercao;

                if (guia.Edit)
                {
                    entidade = _db.TAB_ICMGuias.Find(guia.Cod);
                    if (entidade == null)
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Guia não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    estadoValidacao = Util.TipoDeValidacao.Atualizacao;
                }

                // Fields are copied unconditionally, so a null in the input overwrites a stored
                // value on update.
                entidade.Tipo = guia.Tipo;
                entidade.CodEmpresas = guia.CodEmpresas;
                entidade.Data = guia.Data;
                entidade.CodigoAjuste = guia.CodigoAjuste;
                entidade.DescricaoComplementar = guia.DescricaoComplementar;
                entidade.DescricaoComplementar2 = guia.DescricaoComplementar2;
                entidade.NumeroDocumentoArrecadacao = guia.NumeroDocumentoArrecadacao;
                entidade.NumeroProcesso = guia.NumeroProcesso;
                entidade.OrigemProcesso = guia.OrigemProcesso;
                entidade.ValorAjuste = guia.ValorAjuste;
                entidade.DescricaoResumoProcesso = guia.DescricaoResumoProcesso;
                entidade.TipoAjusteApuracao = guia.TipoAjusteApuracao;
                entidade.XMLConsultaGuia = guia.XMLConsultaGuia;
                entidade.PDFGuia = guia.PDFGuia;
                entidade.CodFinanceiroTitulos = guia.CodFinanceiroTitulos;
                entidade.Situacao = guia.Situacao;
                entidade.InformacoesComplementares = guia.InformacoesComplementares;
                entidade.EstadoRecolhimento = guia.EstadoRecolhimento;
                entidade.Motivo = guia.Motivo;

                //somente na inserção os documentos serão alterados
                //já existentes não podem ser alterados
                if (!guia.Edit)
                {
                    foreach (var documento in guia.Documentos)
                    {
                        // Linking through the entity object rather than a key lets documents point
                        // at a guide that has no Cod before it is saved. CodUsuarios is always
                        // null for these rows.
                        var persisteDoc = new GuiaICMSDocumentos()
                        {
                            Edit = documento.Edit,
                            TAB_ICMGuias = entidade,
                            Cod = documento.Cod,
                            CodNotas = documento.CodNotas,
                            ValorAjuste = documento.ValorAjuste,
                            CodUsuarios = null,
                            CodICMGuias = documento.CodICMGuias
                        };

                        // persisteEntidade false keeps the document pending until the guide is
                        // saved.
                        TAB_ICMGuiasDocumentos entidadeDocumento = new GravarGuiaICMSDocumentos(_db).Gravar(persisteDoc, false);
                        _db.TAB_ICMGuiasDocumentos.Add(entidadeDocumento);
                    }
                }

                entidade.Validar(estadoValidacao, _db);

                // On update, the row loaded by Find is explicitly marked Modified. On insert, the
                // new object is added to the set.
                if (guia.Edit)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_ICMGuias.Add(entidade);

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
