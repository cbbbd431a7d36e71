/*
 * Reads the grain configurator row into a Configuracao for the royalties credit write-off
 * integration, checks the write-off status of billing authorization items and shipping tickets
 * through verifier classes, and requests a new access token and stores it. The methods share the
 * _db context, which is passed on to each verifier, so their reads and saves go through the same
 * context. SolicitarTokenAcessoAPI runs the authentication request and only then calls
 * AtualizaTokenConfiguradorGraos, which saves configuracao.AccessTokenAtualizado into the same
 * configurator row that PopulaEntidadeConfiguracao reads.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas;
using Jalritor.Util.UI.Mensagens.Exception;
using AtualizacaoDataBase.Enumerados;
using System.Linq.Expressions;
using System.Threading;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    public class BaixaCreditosRoyaltiesRalsarex
    {
        DataBaseEntities _db;

        public BaixaCreditosRoyaltiesRalsarex(DataBaseEntities db = null)
        {
            // A context passed in is shared with the caller and its pending changes, and one is
            // created only when none is given.
            _db = db == null ? new DataBaseEntities() : db;
        }

        public Configuracao PopulaEntidadeConfiguracao()
        {
            // Only the first configurator row is used, and the result is null when the table is
            // empty.
            return (from cfgrao in _db.TAB_ConfiguradorGraos
                    select new Configuracao
                    {
                        AccessToken = cfgrao.AccessTokenBaixaCreditosRoyaltiesRalsarex,
                        ClientId = cfgrao.ClientIDBaixarCreditosRoyaltiesRalsarex,
                        ClientSecret = cfgrao.ClientSecretBaixarCreditosRoyaltiesRalsarex,
                        GrantType = cfgrao.GrantTypeBaixarCreditosRoyaltiesRalsarex,
                        Audience = cfgrao.AudienceBaixarCreditosRoyaltiesRalsarex,
                        Usuario = cfgrao.UsuarioBaixaCreditosRoyaltiesRalsarex,
                        URLAutenticacao = cfgrao.URLAutenticacaoBaixaCreditosRoyaltiesRalsarex,
                        URLConsumo = cfgrao.URLConsumoBaixaCreditosRoyaltiesRalsarex
                    }).FirstOrDefault();
        }

        /// <summary>
        /// The CNPJ of the head office of the company holding cnpjEmpresa: the registered company
        /// with the same CNPJ root (first 8 digits) and branch 0001; the company's own CNPJ when
        /// none is registered.
        /// </summary>
        internal static string CNPJMatriz(DataBaseEntities db, string cnpjEmpresa)
        {
            string digitos = new string((cnpjEmpresa ?? "").Where(char.IsDigit).ToArray());
            if (digitos.Length != 14)
                return cnpjEmpresa;

            foreach (string cnpj in db.TAB_Empresas.Select(emp => emp.CNPJ).ToList())
            {
                string outro = new string((cnpj ?? "").Where(char.IsDigit).ToArray());
                // Example: "12.345.678/0003-10" gives digits 12345678000310 and root 12345678, so
                // a registered "12345678000195" matches on the root and on branch 0001.
                if (outro.Length == 14 && outro.Substring(0, 8) == digitos.Substring(0, 8) && outro.Substring(8, 4) == "0001")
                    return cnpj;
            }
            return cnpjEmpresa;
        }

        public void VerificarStatusAutorizacaoFaturamentoItem(int codAutorizacaoFaturamentoItem,StatusBaixa statusBaixa, bool cancelarItem = false)
        {
            var verificaStatus = new VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(_db);
            verificaStatus.Verificar(codAutorizacaoFaturamentoItem, statusBaixa);

            // The condition reduces to ProcessandoRegistro or ProcessandoCancelamento, so only a
            // status still in progress is checked once more.
            if ((statusBaixa.Status != Status.ConfirmadoRegistro) &&
                (!(statusBaixa.Status != Status.ConfirmadoRegistro && statusBaixa.Status != Status.ProcessandoRegistro) || 
                statusBaixa.Status == Status.ProcessandoCancelamento))
            {
                // This blocks the calling thread for 3 seconds before the single retry, and there
                // is no further loop.
                Thread.Sleep(3000);
                verificaStatus.Verificar(codAutorizacaoFaturamentoItem, statusBaixa);
            }

            // A cancellation must end in Cancelado, whether or not the status was checked again.
            if (cancelarItem && statusBaixa.Status != Status.Cancelado)
                throw new Exception("Status da baixa diferente de cancelado.");
        }

        public void VerificarStatusRomaneio(int codRomaneio,StatusBaixa statusBaixa)
        {
            var verificaStatus = new VerificaStatusBaixaCreditosRoyaltiesRalsarexRomaneio(_db);
            // The ref targets this method's own parameter, so if Verificar assigns a new object,
            // the caller keeps its original reference and sees only changes made to the object it
            // passed.
            verificaStatus.Verificar(codRomaneio, ref statusBaixa);
        }

        public void AtualizaTokenConfiguradorGraos(Configuracao configuracao)
        {
            // With no configurator row, config is null and the next line throws
            // NullReferenceException.
            var config = _db.TAB_ConfiguradorGraos.FirstOrDefault();
            config.AccessTokenBaixaCreditosRoyaltiesRalsarex = configuracao.AccessTokenAtualizado;
            // Marking only this property as modified makes the update cover the token column.
            _db.Entry(config).Property(props => props.AccessTokenBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.SaveChanges();
        }

        public void SolicitarTokenAcessoAPI(Configuracao configuracao)
        {
            try
            {
                var baixaCreditos = new BaixaCreditosRoyealtiesRalsarex();

                baixaCreditos.asAutenticacao(configuracao).SolicitarTokenAcesso();

                // The save reads AccessTokenAtualizado only after the token request has run, so
                // these two steps must stay in this order.
                AtualizaTokenConfiguradorGraos(configuracao);
            }
            catch (System.Exception ex)
            {
                // Only the message is carried over, and the original exception type and stack
                // trace are lost.
                throw new Exception(ex.Message);
            }
        }
    }
}
