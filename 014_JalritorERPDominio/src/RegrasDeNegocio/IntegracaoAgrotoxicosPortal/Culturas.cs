/*
 * Copies crop records from the agrochemical portal into the local TAB_Culturas table, and offers
 * lookups that pass straight through to the portal client. The Buscar methods only wrap the portal
 * client and rethrow any failure as RegraDeNegocioException. Importar first checks that the cloud
 * prescription plan is active and loads every local crop. It can require each local crop to
 * already carry a portal code, then walks the portal list and matches crops by that code. A
 * matched crop is saved, its integration codes are upserted one by one, and SaveChanges runs once
 * per crop; an unmatched crop is created with its integration codes attached to the entity given
 * to Gravar.
 */
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using Jalritor.Util.AppPortal.Agrotoxico;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class Culturas
    {
        /// <summary>
        /// Assigned at the start of each Importar call and read only inside that call, so it
        /// carries nothing needed between calls.
        /// </summary>
        private Repositorio.DataBaseEntities _db;

        /// <summary>
        /// Looks up one crop by its portal code; any failure is rethrown as RegraDeNegocioException
        /// with the original message and inner exception.
        /// </summary>
        public Util.AppPortal.Agrotoxico.Entidades.Cultura Buscar(int codCultura)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.Culturas().Buscar(codCultura);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Paged portal search filtered by description, 20 per page by default; the fixed false
        /// fourth argument is passed to the portal client as is.
        /// </summary>
        public List<Util.AppPortal.Agrotoxico.Entidades.Cultura> Buscar(string filtroDescricao = "", int pagina = 1, int tamanhoPagina = 20)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.Culturas().Buscar(filtroDescricao, pagina, tamanhoPagina, false);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Passes a null list so the full Importar downloads every portal crop itself.
        /// </summary>
        public void Importar(Repositorio.DataBaseEntities db, bool importandoReceita)
        {
            Importar(db, null, importandoReceita);
        }

        /// <summary>
        /// With importandoReceita true, the first portal crop that has no local link stops the
        /// whole import; with false, any local crop without a portal code stops it before anything
        /// is written. This method does not roll back crops handled before an exception.
        /// </summary>
        public void Importar(Repositorio.DataBaseEntities db, List<Util.AppPortal.Agrotoxico.Entidades.Cultura> culturasPortal, bool importandoReceita)
        {
            try
            {
                _db = db;

                // The plan check runs before any read or write, so nothing changes without the
                // module.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.CONSULTA_RECEITUARIO_NUVEM))
                    throw new RegraDeNegocioException("Plano não contratado para importar as culturas sugeridas. Entre em contato com o suporte.").asWarning();

                // Loaded once; matching below uses this list, so crops created during the loop are
                // not in it.
                var culturasERP = _db.TAB_Culturas.ToList();
                // In the prescription import this check is skipped, because an unlinked portal
                // crop is reported item by item inside the loop instead.
                if(!importandoReceita)
                    ValidarAssociacao(ref culturasERP);

                // The full download runs only when the caller passed null; an empty list imports
                // nothing.
                if (culturasPortal == null)
                    culturasPortal = new Util.AppPortal.Agrotoxico.Culturas().BuscarTodos(true);

                foreach (var itemPortal in culturasPortal)
                {
                    // Matches on the stored portal code; if several local crops share it, the
                    // first one wins.
                    var culturaERP = culturasERP
                        .Where(x => x.CodCulturasIntegracaoReceituarioPortal == itemPortal.Cod)
                        .FirstOrDefault();

                    if (importandoReceita && culturaERP == null)
                        throw new RegraDeNegocioException("A cultura com a descrição '" + itemPortal.Descricao +  "' não possui uma associação. Acesse o cadastro de culturas e realize a associação da cultura que está sendo importada.");

                    // The description always comes from the portal, while the type and seed
                    // species are kept from the local crop, or left null for a new one; Cod is 0
                    // when no local crop matched.
                    var cultura = new RegrasDeNegocio.Culturas.Culturas.Entidades.Culturas
                    {
                        Cod = (culturaERP != null ? culturaERP.Cod : 0),
                        Descricao = itemPortal.Descricao,
                        CodCulturasTipos = (culturaERP != null ? culturaERP.CodCulturasTipos : null),
                        CodEspeciesSementes = (culturaERP != null ? culturaERP.CodEspeciesSementes : null),
                        CodCulturasIntegracaoReceituarioPortal = itemPortal.Cod
                    };

                    // Stays true only for an existing local crop, which takes the per-integration
                    // upsert path after Gravar; a new crop gets its integrations inside the entity
                    // passed to Gravar.
                    var insert = true;

                    if (culturaERP == null)
                    {
                        insert = false;

                        foreach (var itemAssociacao in itemPortal.CulturaIntegracoes)
                        {
                            cultura.CulturasIntegracoes.Add(new RegrasDeNegocio.Culturas.CulturasIntegracoes.Entidades.CulturasIntegracoes
                            {
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao.ToString(),
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao)
                            });
                        }
                    }

                    // Gravar returns the stored row, whose Cod and TAB_CulturasIntegracoes the
                    // upsert below relies on.
                    culturaERP = new RegrasDeNegocio.Culturas.Culturas.GravarCulturas(db).Gravar(cultura, true);

                    if (insert)
                    {
                        foreach (var itemAssociacao in itemPortal.CulturaIntegracoes)
                        {
                            var tipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao);

                            // Integrations are matched by type alone; the existing row's Cod is
                            // reused so that row is updated, and Cod 0 is sent when that type has
                            // no row yet.
                            var associacaoERP = culturaERP.TAB_CulturasIntegracoes
                                .Where(x => x.TipoIntegracao == tipoIntegracao)
                                .FirstOrDefault();

                            new RegrasDeNegocio.Culturas.CulturasIntegracoes.GravarCulturasIntegracoes(db).Gravar(new RegrasDeNegocio.Culturas.CulturasIntegracoes.Entidades.CulturasIntegracoes
                            {
                                Cod = (associacaoERP != null ? associacaoERP.Cod : 0),
                                CodCulturas = culturaERP.Cod,
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao.ToString(),
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = tipoIntegracao
                            }, false);
                        }

                        // Commits this crop's integration changes before moving to the next portal
                        // item.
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
        /// Collects the descriptions of every local crop whose portal code is null or 0 and reports
        /// them all in one message; for example, unset crops A and B give "A, B". The list is only
        /// read.
        /// </summary>
        private void ValidarAssociacao(ref List<TAB_Culturas> culturas)
        {
            var culturasErro = culturas.Where(x => x.CodCulturasIntegracaoReceituarioPortal.GetValueOrDefault() == 0)
                .Select(x => x.Descricao).ToList();

            if (culturasErro.Count > 0)
            {
                var lista = string.Join(", ", culturasErro);
                throw new RegraDeNegocioException("As seguintes culturas não foram informadas no campo 'Cultura Integração Receituário': " + lista + ". Acesse o cadastro e informe-as para realizar a integração.");
            }
                
        }
    }
}
