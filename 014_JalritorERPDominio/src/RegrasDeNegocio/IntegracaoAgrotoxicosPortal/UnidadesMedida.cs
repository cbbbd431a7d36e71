/*
 * Copies units of measure from the agrochemical portal into agrotoxico_TAB_UnidadesMedidas. Unlike
 * the crop and application type imports, it has no prescription mode and no upfront link check. A
 * portal unit is matched by its stored portal code, or failing that by trimmed description, and
 * the portal code is written back after each save. An existing unit then has its integration codes
 * upserted by type with a second SaveChanges, while a new unit receives its integrations inside
 * the entity given to Gravar.
 */
using Jalritor.Util.AppPortal.Agrotoxico;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class UnidadesMedida
    {
        /// <summary>
        /// Set by Importar and used only within that call.
        /// </summary>
        private Repositorio.DataBaseEntities _db;
        

        /// <summary>
        /// Single portal lookup; failures become RegraDeNegocioException with the same message and
        /// inner exception.
        /// </summary>
        public Util.AppPortal.Agrotoxico.Entidades.UnidadeMedida Buscar(int codUnidadeMedida)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.UnidadesMedida().Buscar(codUnidadeMedida);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Paged portal search, 20 per page by default.
        /// </summary>
        public List<Util.AppPortal.Agrotoxico.Entidades.UnidadeMedida> Buscar(string filtroDescricao = "", int pagina = 1, int tamanhoPagina = 20)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.UnidadesMedida().Buscar(filtroDescricao, pagina, tamanhoPagina, false);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Passes a null list so the full Importar downloads every portal unit.
        /// </summary>
        public void Importar(Repositorio.DataBaseEntities db)
        {
            Importar(db, null);
        }

        public void Importar(Repositorio.DataBaseEntities db, List<Util.AppPortal.Agrotoxico.Entidades.UnidadeMedida> unidadesMedidaPortal)
        {
            try
            {
                _db = db;

                // Nothing is read or written unless the cloud prescription plan is active.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.CONSULTA_RECEITUARIO_NUVEM))
                    throw new RegraDeNegocioException("Plano não contratado para importar as unidade de medidas sugeridas. Entre em contato com o suporte.").asWarning();

                // Used as a snapshot for matching; units created in the loop are not added to it.
                var unidadesMedidaERP = _db.agrotoxico_TAB_UnidadesMedidas.ToList();

                if (unidadesMedidaPortal == null)
                    unidadesMedidaPortal = new Util.AppPortal.Agrotoxico.UnidadesMedida().BuscarTodos(true);

                foreach (var itemPortal in unidadesMedidaPortal)
                {
                    var unidadeMedidaERP = unidadesMedidaERP
                        .Where(x => x.CodUnidadeMedidaIntegracaoReceituarioPortal == itemPortal.Cod)
                        .FirstOrDefault();

                    // Fallback match by description, case-sensitive after trimming both sides; for
                    // example, local "Kg " matches portal "Kg" but not "kg". This lets a local
                    // unit that has no portal code be linked instead of duplicated.
                    if (unidadeMedidaERP == null)
                        unidadeMedidaERP = unidadesMedidaERP.Where(x => x.Descricao.Trim().Equals(itemPortal.Descricao.Trim())).FirstOrDefault();

                    // The unit type is always taken from the portal and replaces the local one.
                    var tipoUnidadePortal = EnumHelper.RetornaEnum<TipoUnidadesMedidas>(itemPortal.TipoUnidade);

                    var unidadeMedida = new RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades.UnidadesMedidas
                    {
                        Cod = (unidadeMedidaERP != null ? unidadeMedidaERP.Cod : 0),
                        Descricao = itemPortal.Descricao,
                        TipoUnidade = tipoUnidadePortal
                    };

                    // True only when a local unit matched by code or by description; such a unit
                    // has its integrations upserted after saving.
                    var insert = true;

                    if (unidadeMedidaERP == null)
                    {
                        insert = false;

                        foreach (var itemAssociacao in itemPortal.UnidadeMedidaIntegracoes)
                        {
                            unidadeMedida.UnidadesMedidasIntegracoes.Add(new RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades.UnidadesMedidasIntegracoes
                            {
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao,
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao)
                            });
                        }
                    }

                    // Gravar returns the stored row, used for its Cod and its current
                    // integrations.
                    unidadeMedidaERP = new RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.GravarUnidadeMedida(db).Gravar(unidadeMedida, false);

                    // Setting the portal code after Gravar links a unit that matched by
                    // description, so later imports find it by code; this SaveChanges runs for
                    // every unit.
                    unidadeMedidaERP.CodUnidadeMedidaIntegracaoReceituarioPortal = itemPortal.Cod;
                    db.SaveChanges();

                    if (insert)
                    {
                        foreach (var itemAssociacao in itemPortal.UnidadeMedidaIntegracoes)
                        {
                            var tipoIntegracao = EnumHelper.RetornaEnum<TipoIntegracao>(itemAssociacao.TipoIntegracao);

                            // An existing integration of the same type is updated through its Cod;
                            // otherwise Cod 0 is sent.
                            var associacaoERP = unidadeMedidaERP.agrotoxico_TAB_UnidadesMedidasIntegracoes
                                .Where(x => x.TipoIntegracao == tipoIntegracao)
                                .FirstOrDefault();

                            new RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.GravarUnidadeMedidaIntegracoes(db).Gravar(new RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades.UnidadesMedidasIntegracoes
                            {
                                Cod = (associacaoERP != null ? associacaoERP.Cod : 0),
                                CodUnidadesMedidas = unidadeMedidaERP.Cod,
                                CodigoIntegracao = itemAssociacao.CodigoIntegracao,
                                Descricao = itemAssociacao.Descricao,
                                TipoIntegracao = tipoIntegracao
                            }, false);
                        }

                        // Second commit, holding the integration upserts of an existing unit.
                        db.SaveChanges();
                    }
                }
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }
    }
}
