/*
 * Copies application types from the agrochemical portal into the local
 * agrotoxico_TAB_TiposAplicacaoAgrotoxicos table. The Buscar methods forward to the portal client
 * and rethrow failures as RegraDeNegocioException. Importar checks the cloud prescription plan,
 * loads all local types, can require every one to already have a portal code, and then matches
 * each portal type by that code. An existing type is saved, its integration codes are upserted by
 * type, and SaveChanges runs once per type; a new type is saved once with its integrations
 * attached.
 */
using Jalritor.Util.AppPortal.Agrotoxico;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using ModelAgrotoxico = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class TiposAplicacoes
    {
        /// <summary>
        /// Assigned at the start of Importar and used only inside that call.
        /// </summary>
        private Repositorio.DataBaseEntities _db;


        /// <summary>
        /// Fetches one application type by its portal code; errors keep their message and inner
        /// exception.
        /// </summary>
        public Util.AppPortal.Agrotoxico.Entidades.TipoAplicacao Buscar(int codTipoAplicacao)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.TipoAplicacao().Buscar(codTipoAplicacao);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Paged portal search, 20 per page by default; retornarIntegracoes is passed through, so
        /// the caller chooses whether integration codes come back.
        /// </summary>
        public List<Util.AppPortal.Agrotoxico.Entidades.TipoAplicacao> Buscar(string filtroDescricao = "", int pagina = 1, int tamanhoPagina = 20, bool retornarIntegracoes = false)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.TipoAplicacao().Buscar(filtroDescricao, pagina, tamanhoPagina, retornarIntegracoes);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }



        /// <summary>
        /// Passes a null list so the full Importar downloads every portal type itself.
        /// </summary>
        public void Importar(Repositorio.DataBaseEntities db, bool importandoReceita)
        {
            Importar(db, null, importandoReceita);
        }

        /// <summary>
        /// With importandoReceita true, the first portal type with no local link aborts the import;
        /// with false, any local type lacking a portal code aborts it before any write.
        /// </summary>
        public void Importar(Repositorio.DataBaseEntities db, List<Util.AppPortal.Agrotoxico.Entidades.TipoAplicacao> tiposAplicacoesPortal, bool importandoReceita)
        {
            try
            {
                _db = db;

                // Checked before anything is loaded, so nothing is read or written without the
                // plan.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.CONSULTA_RECEITUARIO_NUVEM))
                    throw new RegraDeNegocioException("Plano não contratado para importar os tipos de aplicações sugeridos. Entre em contato com o suporte.");

                // Read once; types created in this loop are not added to the list used for
                // matching.
                var tiposAplicacoesAgrotoxicos = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.ToList();
                if (!importandoReceita)
                    ValidarAssociacao(ref tiposAplicacoesAgrotoxicos);

                // Only a null list triggers the full portal download; an empty list does nothing.
                if (tiposAplicacoesPortal == null)
                    tiposAplicacoesPortal = new Util.AppPortal.Agrotoxico.TipoAplicacao().BuscarTodos(true);

                foreach (var itemPortal in tiposAplicacoesPortal)
                {
                    // The first local type with the same portal code is the match.
                    var tipoAplicacaoAgrotoxico = tiposAplicacoesAgrotoxicos
                        .Where(x => x.CodTipoAplicacaoIntegracaoReceituarioPortal == itemPortal.Cod)
                        .FirstOrDefault();

                    if (importandoReceita && tipoAplicacaoAgrotoxico == null)
                        throw new RegraDeNegocioException("Tipo de aplicação com a descrição '" + itemPortal.Descricao + "' não possui uma associação. Acesse o cadastro dos tipos de aplicação e realize a associação.");

                    // Edit is true exactly when a local type matched, and Cod is then that type's
                    // key, otherwise 0; the description is always overwritten with the portal's.
                    var tipoAplicacao = new RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades.TiposAplicacao
                    {
                        Edit = (tipoAplicacaoAgrotoxico != null),
                        Cod = (tipoAplicacaoAgrotoxico != null ? tipoAplicacaoAgrotoxico.Cod : 0),
                        Descricao = itemPortal.Descricao,
                        CodTipoAplicacaoIntegracaoReceituarioPortal = itemPortal.Cod
                    };

                    // Stays true for an existing type, whose integrations are upserted after
                    // saving; a new type carries them inside the entity given to Gravar instead.
                    var insert = true;

                    if (tipoAplicacaoAgrotoxico == null)
                    {
                        insert = false;

                        foreach (var itemAssociacao in itemPortal.TipoAplicacaoIntegracoes)
                        {
                            tipoAplicacao.TiposAplicacaoIntegracoes.Add(new RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades.TiposAplicacaoIntegracoes
                            {
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao,
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao)
                            });
                        }
                    }

                    // The returned row supplies the Cod and the current integration rows used
                    // below.
                    tipoAplicacaoAgrotoxico = new RegrasDeNegocio.Agrotoxicos.TiposAplicacao.GravarTipoAplicacao(db).Gravar(tipoAplicacao);

                    if (insert)
                    {
                        foreach (var itemAssociacao in itemPortal.TipoAplicacaoIntegracoes)
                        {
                            var tipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao);

                            // One integration per TipoIntegracao is assumed: the existing row for
                            // that type is reused by its Cod, or Cod 0 is sent when none exists.
                            var associacaoERP = tipoAplicacaoAgrotoxico.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes
                                .Where(x => x.TipoIntegracao == tipoIntegracao)
                                .FirstOrDefault();

                            new RegrasDeNegocio.Agrotoxicos.TiposAplicacao.GravarTiposAplicacaoIntegracoes(db).Gravar(new RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades.TiposAplicacaoIntegracoes
                            {
                                Cod = (associacaoERP != null ? associacaoERP.Cod : 0),
                                CodTiposAplicacaoAgrotoxicos = tipoAplicacaoAgrotoxico.Cod,
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao,
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = tipoIntegracao
                            }, false);
                        }

                        // Commits this type's integration changes before the next portal item.
                        db.SaveChanges();
                    }
                }
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Unlike the crop check, this reports only the first local type whose portal code is null
        /// or 0. The list is only read.
        /// </summary>
        private void ValidarAssociacao(ref List<ModelAgrotoxico.agrotoxico_TAB_TiposAplicacaoAgrotoxicos> tiposAplicacoesAgrotoxicos)
        {
             if(tiposAplicacoesAgrotoxicos.Any(x => x.CodTipoAplicacaoIntegracaoReceituarioPortal.GetValueOrDefault() == 0))
            {
                // The Any above guarantees a match, so FirstOrDefault cannot return null here.
                var descricao = tiposAplicacoesAgrotoxicos.Where(x => x.CodTipoAplicacaoIntegracaoReceituarioPortal.GetValueOrDefault() == 0).FirstOrDefault().Descricao;
                throw new RegraDeNegocioException("O Tipo da aplicação '"+ descricao + "' não foi informado o campo 'Tipo Aplicação Integração Receituário'. Acesse o cadastro e informe-o para realizar a integração.");
            }

        }
    }
}
