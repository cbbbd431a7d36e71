/*
 * Sends notes to the agrochemical integration and records the status of each returned item.
 * IntegrarNotas.EnviarNotas loads the configuration for a company and builds the payload with
 * MontaClasseEnvio. It sends the payload and then passes each NotaRetorno to
 * GravarStatusIntegracao.Gravar. Gravar upserts one agrotoxico_TAB_NotasIntegracoes row, keyed by
 * note, product, lot and integration type. All writes go through the same DataBaseEntities
 * context. Once every status is stored, any item that failed to integrate raises a
 * RegraDeNegocioException.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Integracoes.Agrotoxicos;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Notas.Entidades;
using Newtonsoft.Json;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Notas
{
    using Nota = Jalritor.Integracoes.Agrotoxicos.Entidades.Nota;
    class GravarStatusIntegracao
    {
        private DataBaseEntities _db;

        internal GravarStatusIntegracao(DataBaseEntities db)
        {
            _db = db;
        }

        /// <summary>
        /// With persistirEntidade false, changes stay in the shared context so several calls can be
        /// saved together. The default saves at the end of each call.
        /// </summary>
        internal void Gravar(NotaIntegracoes notaIntegracoes, bool integrandoCancelamento, bool persistirEntidade = true)
        {
            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Alterar;

            // A row matching all four key fields is updated. Otherwise a new row is added to the
            // context before its fields are filled, and validation runs as Inserir.
            var agrotoxicoTABNotasIntegracoes = _db.agrotoxico_TAB_NotasIntegracoes.Where(x => x.CodNotas == notaIntegracoes.CodNotas && x.CodProdutos == notaIntegracoes.CodProdutos
                                && x.Lote == notaIntegracoes.Lote && x.TipoIntegracao == notaIntegracoes.TipoIntegracao).FirstOrDefault();
            if (agrotoxicoTABNotasIntegracoes == null)
            {
                agrotoxicoTABNotasIntegracoes = new agrotoxico_TAB_NotasIntegracoes();
                _db.agrotoxico_TAB_NotasIntegracoes.Add(agrotoxicoTABNotasIntegracoes);
                tipoDeValidacao = TipoDeValidacao.Inserir;
            }
            agrotoxicoTABNotasIntegracoes.CodNotas = notaIntegracoes.CodNotas;
            agrotoxicoTABNotasIntegracoes.CodProdutos = notaIntegracoes.CodProdutos;
            agrotoxicoTABNotasIntegracoes.Lote = notaIntegracoes.Lote;
            agrotoxicoTABNotasIntegracoes.TipoIntegracao = notaIntegracoes.TipoIntegracao;
            // The remote ID is written only once. A stored ID is never replaced, and a new one is
            // taken only if it is positive. For example, stored null with incoming 42 gives 42,
            // stored 42 with incoming 57 keeps 42, and stored null with incoming 0 stays null.
            agrotoxicoTABNotasIntegracoes.IDIntegracao = !agrotoxicoTABNotasIntegracoes.IDIntegracao.HasValue && notaIntegracoes.IDIntegracao > 0 ? notaIntegracoes.IDIntegracao : agrotoxicoTABNotasIntegracoes.IDIntegracao;
            //se está integrando o cancelamento e o retorno da integração deu sucesso (motivo vazio), salva os dados
            if (integrandoCancelamento && notaIntegracoes.Motivo == "")
            {
                //se já não foi salvo o registro com int. canc. integrada, então salva esse para passar a compor a integração
                if (!agrotoxicoTABNotasIntegracoes.IntegradoCancelamento.HasValue)
                {
                    // Reached only for a cancellation whose Motivo is exactly empty. A
                    // cancellation returning null or a reason skips both branches, so only Motivo
                    // below changes. The cancellation flag and date are set just the first time.
                    agrotoxicoTABNotasIntegracoes.IntegradoCancelamento = true;
                    agrotoxicoTABNotasIntegracoes.DataIntegracaoCancelamento = DateTime.Now;
                    // Clearing Motivo makes the stored reason null instead of empty.
                    notaIntegracoes.Motivo = null;
                }
            }
            //senão, por ter integrado ou gerado erro na integração (entrou de alguma forma nesse método), salva os dados da integração
            else if (!integrandoCancelamento)
            {
                // DataIntegracao is stamped only on the change from not integrated to integrated,
                // so a resend keeps the first date. Motivo is cleared only on that change.
                if (!agrotoxicoTABNotasIntegracoes.Integrado && notaIntegracoes.Integrado)
                {
                    agrotoxicoTABNotasIntegracoes.DataIntegracao = DateTime.Now;
                    notaIntegracoes.Motivo = null;
                }

                // Integrado follows the latest result, so a later failure can set it back to false
                // while DataIntegracao keeps its earlier value.
                agrotoxicoTABNotasIntegracoes.Integrado = notaIntegracoes.Integrado;
            }
            // Motivo is copied on every path, including a cancellation that skipped both branches.
            agrotoxicoTABNotasIntegracoes.Motivo = notaIntegracoes.Motivo;

            // Validation uses Inserir or Alterar according to whether the lookup above found a
            // row.
            agrotoxicoTABNotasIntegracoes.Validar(tipoDeValidacao, this._db);

            if (persistirEntidade)
                _db.SaveChanges();
        }
    }

    public partial class IntegrarNotas
    {
        private DataBaseEntities _db;

        public IntegrarNotas(DataBaseEntities db)
        {
            // A null context makes the class create its own DataBaseEntities.
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public void EnviarNotas(Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao, int codEmpresas, List<int> codNotas, bool movimentarSementes)
        {
            try
            {
                // The configuration is loaded for the company, with no technician.
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(_db, tipoIntegracao, codEmpresas, null);
                List<Nota> notas = MontaClasseEnvio(tipoIntegracao, codEmpresas, codNotas, movimentarSementes);

                // movimentarSementes is passed to the client as well as to the payload builder.
                var listaRetorno = new Jalritor.Integracoes.Agrotoxicos.Agrotoxicos(configuracoes).EnviarNota(notas, movimentarSementes);
                foreach (NotaRetorno notaRetorno in listaRetorno)
                {
                    NotaIntegracoes notaIntegracoes = new NotaIntegracoes();
                    notaIntegracoes.CodNotas = notaRetorno.CodNotas;
                    notaIntegracoes.CodProdutos = notaRetorno.CodProdutos;
                    notaIntegracoes.Lote = notaRetorno.Lote;
                    notaIntegracoes.IDIntegracao = notaRetorno.IDIntegracao;
                    notaIntegracoes.Integrado = notaRetorno.Integrado;

                    notaIntegracoes.Motivo = notaRetorno.Motivo;
                    notaIntegracoes.TipoIntegracao = tipoIntegracao;

                    // Each item saves on its own, since persistirEntidade keeps its default. Items
                    // saved before a later Gravar throws therefore stay in the database.
                    new GravarStatusIntegracao(_db).Gravar(notaIntegracoes, notaRetorno.IntegradoCancelamento);
                }

                // This check runs only after every returned status is stored, so failures are
                // recorded before the exception.
                if (listaRetorno.Where(x => !x.Integrado).Any())
                    throw new Exception("Erro ao integrar. Verifique o Log do erro criado.");
            }
            catch (Exception ex)
            {
                // Only the message and the original inner exception are kept.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        public List<Nota> MontaClasseEnvio(TipoIntegracao tipoIntegracao, int codEmpresas, List<int> codNotas, bool movimentarSementes)
        {
            var notas = CarregaNotas(tipoIntegracao, codEmpresas, codNotas);
            // The flag chooses which item loader fills the notes. The list is passed by ref, so
            // the loader may replace it.
            if (movimentarSementes)
                CarregaItensSementesNota(ref notas, tipoIntegracao);
            else
                CarregaItensNota(ref notas, tipoIntegracao);
            

            return notas;
        }
    }
}
