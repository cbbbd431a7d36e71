/*
 * Sends agronomic prescriptions to the agrochemical integration and records the result of each.
 * IntegrarReceitas.EnviarReceitas loads the configuration for its integration type and a
 * technician. It builds Receita objects with their recommendations and sends them. It then hands
 * every returned item to this namespace's GravarStatusIntegracao, which writes one
 * agrotoxico_TAB_ReceitaAgronomicaIntegracoes row per prescription code. Statuses are stored
 * before any failure is raised, and all the work shares one DataBaseEntities context.
 */
using Newtonsoft.Json;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Receitas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Receitas
{
    class GravarStatusIntegracao
    {
        private DataBaseEntities _db;

        internal GravarStatusIntegracao(DataBaseEntities db)
        {
            _db = db;
        }

        /// <summary>
        /// The row is located by primary key with Find instead of a field query. A new entity is
        /// attached to the context only after validation.
        /// </summary>
        internal void Gravar(ReceitaAgronomicaIntegracoes receitaAgronomicaIntegracoes, bool integrandoCancelamento, bool persistirEntidade = true)
        {
            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

            Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomicaIntegracoes agrotoxicoTABReceitaAgronomicaIntegracoes = new Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomicaIntegracoes();

            // A code of zero or less skips the lookup and is always treated as an insert.
            if (receitaAgronomicaIntegracoes.CodReceitaAgronomica > 0)
            {
                // Find returns an entity the context already tracks before it queries the
                // database.
                var entidadeConsultada = _db.agrotoxico_TAB_ReceitaAgronomicaIntegracoes.Find(receitaAgronomicaIntegracoes.CodReceitaAgronomica);
                if (entidadeConsultada != null)
                {
                    // Reusing the found entity turns the call into an update, and validation runs
                    // as Alterar.
                    agrotoxicoTABReceitaAgronomicaIntegracoes = entidadeConsultada;
                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
            }
            agrotoxicoTABReceitaAgronomicaIntegracoes.CodReceitaAgronomica = receitaAgronomicaIntegracoes.CodReceitaAgronomica;
            agrotoxicoTABReceitaAgronomicaIntegracoes.TipoIntegracao = receitaAgronomicaIntegracoes.TipoIntegracao;
            // NumeroReceita is replaced on every call with whatever the return carries, including
            // null.
            agrotoxicoTABReceitaAgronomicaIntegracoes.NumeroReceita = receitaAgronomicaIntegracoes.NumeroReceita;
            //se está integrando o cancelamento e o retorno da integração deu sucesso (motivo vazio), salva os dados
            if (integrandoCancelamento && receitaAgronomicaIntegracoes.Motivo == "")
            {
                //se já não foi salvo o registro com int. canc. integrada, então salva esse para passar a compor a integração
                if (!agrotoxicoTABReceitaAgronomicaIntegracoes.IntegradoCancelamento.HasValue)
                {
                    // These fields are set only the first time a cancellation succeeds. Later
                    // successful cancellations leave the original date.
                    agrotoxicoTABReceitaAgronomicaIntegracoes.IntegradoCancelamento = true;
                    agrotoxicoTABReceitaAgronomicaIntegracoes.DataIntegracaoCancelamento = DateTime.Now;
                    agrotoxicoTABReceitaAgronomicaIntegracoes.Motivo = null;
                }
            }
            //senão, por ter integrado ou gerado erro na integração (entrou de alguma forma nesse método), salva os dados da integração
            else if (!integrandoCancelamento)
            {
                // DataIntegracao is stamped only on the change from not integrated to integrated,
                // which also clears the incoming Motivo.
                if (!agrotoxicoTABReceitaAgronomicaIntegracoes.Integrado && receitaAgronomicaIntegracoes.Integrado)
                {
                    agrotoxicoTABReceitaAgronomicaIntegracoes.DataIntegracao = DateTime.Now;
                    receitaAgronomicaIntegracoes.Motivo = null;
                }
                // Integrado follows the latest result, so a later failure can reset it to false.
                agrotoxicoTABReceitaAgronomicaIntegracoes.Integrado = receitaAgronomicaIntegracoes.Integrado;
            }
            agrotoxicoTABReceitaAgronomicaIntegracoes.Motivo = receitaAgronomicaIntegracoes.Motivo;

            // Validation runs before a new entity is added, so a rejected insert is never attached
            // to the context.
            agrotoxicoTABReceitaAgronomicaIntegracoes.Validar(tipoDeValidacao, this._db);

            // An update marks the whole entity Modified, so all of its columns are written. An
            // insert is added to the set only at this point.
            if (tipoDeValidacao == TipoDeValidacao.Alterar)
                _db.Entry(agrotoxicoTABReceitaAgronomicaIntegracoes).State = System.Data.Entity.EntityState.Modified;
            else
                _db.agrotoxico_TAB_ReceitaAgronomicaIntegracoes.Add(agrotoxicoTABReceitaAgronomicaIntegracoes);

            // With persistirEntidade false, the change waits in the context for a later
            // SaveChanges.
            if (persistirEntidade)
                _db.SaveChanges();
        }
    }

    public partial class IntegrarReceitas
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarReceitas(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            // A null context makes the class create its own DataBaseEntities.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _tipoIntegracao = tipoIntegracao;
        }

        public void EnviarReceitas(List<int> codReceitas, int codTecnico)
        {
            try
            {
                // The configuration is keyed by the technician, with no company.
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao, null, codTecnico);
                var listaReceitas = MontaClasseEnvio(codReceitas);
                var listaRetorno = new Jalritor.Integracoes.Agrotoxicos.Agrotoxicos(configuracoes).EnviarReceita(listaReceitas);

                foreach (var retorno in listaRetorno)
                {
                    ReceitaAgronomicaIntegracoes receitaAgronomicaIntegracoes = new ReceitaAgronomicaIntegracoes();
                    receitaAgronomicaIntegracoes.CodReceitaAgronomica = retorno.CodReceitaAgronomica;
                    receitaAgronomicaIntegracoes.Integrado = retorno.Integrado;
                    receitaAgronomicaIntegracoes.Motivo = retorno.Motivo;
                    receitaAgronomicaIntegracoes.TipoIntegracao = _tipoIntegracao;
                    receitaAgronomicaIntegracoes.NumeroReceita = retorno.NumeroReceita;

                    // Each returned prescription is saved separately. Items stored before a later
                    // failure remain saved.
                    new GravarStatusIntegracao(_db).Gravar(receitaAgronomicaIntegracoes, retorno.IntegradoCancelamento);
                }

                // Failures are reported only after all statuses are written, so every item's
                // Motivo is stored first.
                if (listaRetorno.Where(x => !x.Integrado).Any())
                    throw new Exception("Erro ao integrar. Verifique o Log do erro criado.");
            }
            catch (Exception ex)
            {
                // Only the message and the original inner exception are kept.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        private List<Receita> MontaClasseEnvio(List<int> codReceitas)
        {
            // Loads the Receita objects for the given codes, and the recommendations are then
            // filled into them.
            List<Receita> receitas = CarregaReceitas(codReceitas);

            // The list is passed by ref, so CarregaRecomendacoes may fill it in place or replace
            // it.
            CarregaRecomendacoes(ref receitas);

            return receitas;
        }
    }
}
