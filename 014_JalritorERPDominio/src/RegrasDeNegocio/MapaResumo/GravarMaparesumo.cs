/*
 * Inserts or updates one map-summary record from an MV_MapaResumo. Unlike the rate save, edit mode
 * comes from the editar argument and not from a flag on the model, and it defaults to insert. When
 * editing, the stored row is found by Cod, every field is overwritten and the entity is marked
 * Modified. On insert, a new entity is filled and added. Validar runs before either step, and
 * SaveChanges runs only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo
{
    public class GravarMapaResumo
    {
        DataBaseEntities db;

        public GravarMapaResumo(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// editar defaults to false, so a caller that leaves it out always inserts, even if
        /// mapaResumo.Cod names an existing row.
        /// </summary>
        public paf_TAB_MapaResumo Gravar(MV_MapaResumo mapaResumo, bool persisteEntidade, bool editar = false)
        {
            try
            {
                paf_TAB_MapaResumo mr = new paf_TAB_MapaResumo();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inclusao;

                // Se for editar, pesquisa o registro na base para atualizar
                if (editar)
                {
                    // Find returns null when no row has this Cod, and that case becomes the
                    // business-rule error below.
                    mr = db.paf_TAB_MapaResumos.Find(mapaResumo.Cod);

                    if (mr == null)
                        throw new RegraDeNegocioException("Mapa Resumo não foi encontrado, não foi possível realizar a atualização.");

                    tipoValidacao = TipoDeValidacao.Edicao;
                }
                // Every field is assigned on both paths, so an update replaces each stored value,
                // including setting nullable ones to null when the model leaves them unset. Cod is
                // not assigned, so an inserted entity keeps its default key while an edited one
                // keeps the key it was found with.
                mr.CodEmpresas = mapaResumo.CodEmpresas;
                mr.Ordem = mapaResumo.Ordem;
                mr.ValorAcrescimos = mapaResumo.ValorAcrescimos;
                mr.ValorCancelamentos = mapaResumo.ValorCancelamentos;
                mr.ContadorOrdemOperacao = mapaResumo.ContadorOrdemOperacao;
                mr.NumeroReducaoZ = mapaResumo.NumeroReducaoZ;
                mr.ContadorReinicioOperacao = mapaResumo.ContadorReinicioOperacao;
                mr.COOFinal = mapaResumo.COOFinal;
                mr.COOInicial = mapaResumo.COOInicial;
                mr.DataEmissaoReducaoZ = mapaResumo.DataEmissaoReducaoZ;
                mr.HoraEmissaoReducaoZ = mapaResumo.HoraEmissaoReducaoZ;
                mr.DataMovimentoECF = mapaResumo.DataMovimentoECF;
                mr.ValorDescontos = mapaResumo.ValorDescontos;
                mr.DataInsercao = mapaResumo.DataInsercao;
                mr.GTFinal = mapaResumo.GTFinal;
                mr.ValorIsentos = mapaResumo.ValorIsentos;
                mr.ValorAcrescimosISSQN = mapaResumo.ValorAcrescimosISSQN;
                mr.ValorCancelamentosISSQN = mapaResumo.ValorCancelamentosISSQN;
                mr.ValorDescontosISSQN = mapaResumo.ValorDescontosISSQN;
                mr.ValorIsentoISSQN = mapaResumo.ValorIsentoISSQN;
                mr.ValorNaoIncidenciaISSQN = mapaResumo.ValorNaoIncidenciaISSQN;
                mr.ValorSubstituicaoTributariaISSQN = mapaResumo.ValorSubstituicaoTributariaISSQN;
                mr.NumeroMapa = mapaResumo.NumeroMapa;
                mr.ValorNaoIncidencia = mapaResumo.ValorNaoIncidencia;
                mr.ValorOperacoesNaoFiscais = mapaResumo.ValorOperacoesNaoFiscais;
                mr.ValorSubstituicaoTributaria = mapaResumo.ValorSubstituicaoTributaria;
                mr.VendaBrutaDia = mapaResumo.VendaBrutaDia;
                mr.CodECF = mapaResumo.CodECF;
                mr.DataEnvioFisco = mapaResumo.DataEnvioFisco;
                mr.ArquivoBlocoXReducaoZ = mapaResumo.ArquivoBlocoXReducaoZ;
                mr.NomeArquivoMapaResumo = mapaResumo.NomeArquivoMapaResumo;

                // The receipt number, return message and send status are overwritten as well, so
                // an edit built from a partly filled model clears any earlier send result.
                mr.NumeroRecibo = mapaResumo.NumeroRecibo;
                mr.MensagemRetorno = mapaResumo.MensagemRetorno;
                mr.StatusEnvio = mapaResumo.StatusEnvio;

                // Validation gets the context and runs before the entity is marked or added. On
                // insert, a failure leaves nothing new in the context.
                mr.Validar(tipoValidacao, db);

                // Marking the state as Modified makes Entity Framework write every column of the
                // loaded entity, not only the changed ones.
                if (editar)
                    db.Entry(mr).State = System.Data.Entity.EntityState.Modified;
                else
                    db.paf_TAB_MapaResumos.Add(mr);

                // When this is false, the change stays pending and the caller's later SaveChanges
                // on the same context commits it.
                if (persisteEntidade)
                    db.SaveChanges();

                return mr;
            }
            catch (RegraDeNegocioException erroPrevisto)
            {
                // Business-rule errors are rethrown with their message, and the original is kept
                // as the inner exception. Any other exception passes through.
                throw new RegraDeNegocioException(erroPrevisto.Message, erroPrevisto);
            }
        }
    }
}
