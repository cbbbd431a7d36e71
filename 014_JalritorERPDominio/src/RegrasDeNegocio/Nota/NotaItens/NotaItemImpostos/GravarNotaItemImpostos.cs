/*
 * Applies edited tax values of one or several invoice items to the items already stored, through
 * the shared DataBaseEntities context. For a single item, Gravar loads the row by key and checks
 * two cross-field rules on the ICMS ST and exempted ICMS values. It then copies the edited fields
 * over, runs the entity's own Validar for an update and marks the row modified. Saving is left to
 * the caller when persisteEntidade is false, which the list overload relies on to write every item
 * in one SaveChanges call.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotaItemImpostos.Entidades;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotaItemImpostos
{
    public class GravarNotaItemImpostos
    {
        /// <summary>
        /// Context shared by every call on this instance; when passed in, changes stay pending in
        /// the caller's context until someone saves it.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Without a context a new one is created for this instance; passing one lets this work
        /// join a larger unit of work.
        /// </summary>
        public GravarNotaItemImpostos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Returns the tracked, updated entity. With persisteEntidade false the change exists only
        /// in the context and is written only by a later SaveChanges on the same context.
        /// </summary>
        public TAB_NotasItens Gravar(MV_NotaItemImpostos item, bool persisteEntidade)
        {
            try
            {
                TAB_NotasItens notaProduto;
                var tipo = TipoDeValidacao.Alteracao;

                notaProduto = _db.TAB_NotasItens.Find(item.Cod);
                if (notaProduto == null)
                    throw new RegraDeNegocioException("Item da nota não foi encontrado, não foi possível realizar a atualização.");
                tipo = TipoDeValidacao.Alteracao;

                // Only a positive ST value triggers the check, so zero or negative values pass. A
                // value of 12.30 with a 0 rate fails, while 12.30 with 18 passes.
                if (ConversorHelper.Decimal(item.ValorSubstituicaoTributaria) > 0)
                    if (ConversorHelper.Decimal(item.PercentualSubstituicaoTributaria) == 0)
                        throw new RegraDeNegocioException("Produto sem aliquota de ICMS ST. Caso tenha valor de ICMS ST precisa ter alíquota.", new AttributeValidation("PercentualSubstituicaoTributaria"));

                // A positive exempted ICMS needs a nonzero reason code only when the reason is
                // enabled. For example, 50.00 with code 0 fails if the flag is true, but passes if
                // it is false or null. The byte is turned into text and back to an int before the
                // zero test.
                if (ConversorHelper.Decimal(item.ValorICMSDesonerado) > 0 && (ConversorHelper.Int(item.CodigoMotivoDesoneracaoICMS.ToString()) == 0 && item.habilitadoCodigoMotivoDesoneracaoICMS == true))
                    throw new RegraDeNegocioException("Informado valor de ICMS Desonerado, informe um motivo para a desoneração.", new AttributeValidation("CodigoMotivoDesoneracaoICMS"));

                notaProduto.ST = item.CST;
                notaProduto.CSOSN = item.CSOSN;
                notaProduto.CFOP = item.CFOP;
                notaProduto.ValorBase = item.ValorBase;
                // decimal.ToString uses the current culture, so 18.5 becomes "18,5" under a
                // comma-separator culture and "18.5" under an invariant one.
                notaProduto.PercentualAliquotaICM = item.PercentualAliquotaICM.ToString();
                notaProduto.ValorICM = item.ValorICM;
                notaProduto.AliquotaICMDiferido = item.AliquotaICMDiferido;
                notaProduto.ValorICMDiferido = item.ValorICMDiferido;
                notaProduto.ValorICMOperacao = item.ValorICMOperacao;
                notaProduto.BaseCalculoFCPICMS = item.BaseCalculoFCPICMS;
                notaProduto.AliquotaFCPICMS = item.AliquotaFCPICMS;
                notaProduto.ValorFCPICMS = item.ValorFCPICMS;
                notaProduto.BaseCalculoICMSubstituicao = item.BaseCalculoICMSubstituicao;
                notaProduto.PercentualSubstituicaoTributaria = item.PercentualSubstituicaoTributaria;
                notaProduto.ValorSubstituicaoTributaria = item.ValorSubstituicaoTributaria;
                notaProduto.BaseCalculoFCPST = item.BaseCalculoFCPST;
                notaProduto.AliquotaFCPST = item.AliquotaFCPST;
                notaProduto.ValorFCPST = item.ValorFCPST;
                notaProduto.BaseCalculoICMSubstituicaoRetidoCompra = item.BaseCalculoICMSubstituicaoRetidoCompra;
                notaProduto.PercentualAliquotaSubstituicaoTributariaRetidoCompra = item.PercentualAliquotaSubstituicaoTributariaRetidoCompra;
                notaProduto.ValorSubstituicaoTributariaRetidoCompra = item.ValorSubstituicaoTributariaRetidoCompra;
                notaProduto.BaseCalculoFCPSTRetidoCompra = item.BaseCalculoFCPSTRetidoCompra;
                notaProduto.PercentualAliquotaFCPSTRetidoCompra = item.PercentualAliquotaFCPSTRetidoCompra;
                notaProduto.ValorFCPSTRetidoCompra = item.ValorFCPSTRetidoCompra;
                notaProduto.CSTIPI = item.CSTIPI;
                notaProduto.BaseCalculoIPI = item.BaseCalculoIPI;
                notaProduto.PercentualAliquotaIPI = item.PercentualAliquotaIPI;
                notaProduto.ValorIPI = item.ValorIPI;
                notaProduto.ValorIsentoICM = item.ValorIsentoICM;
                notaProduto.ValorOutrasICM = item.ValorOutrasICM;
                notaProduto.CodigoBeneficioFiscal = item.CodigoBeneficioFiscal;
                notaProduto.ValorICMSDesonerado = item.ValorICMSDesonerado;
                notaProduto.CodigoMotivoDesoneracaoICMS = item.CodigoMotivoDesoneracaoICMS;
                notaProduto.CodigoNaturezaRendimento = item.CodigoNaturezaRendimento;
                notaProduto.ValorDesconto = item.ValorDesconto;
                notaProduto.ValorAcrescimo = item.ValorAcrescimo;
                notaProduto.ValorFrete = item.ValorFrete;
                notaProduto.ValorDespesas = item.ValorDespesas;
                notaProduto.ValorSeguro = item.ValorSeguro;
                notaProduto.ValorGuiaSTCompra = item.ValorGuiaSTCompra;
                notaProduto.ValorDiferencialAliquotaCompra = item.ValorDiferencialAliquotaCompra;
                notaProduto.OutrosValoresAdicionaisCompra = item.OutrosValoresAdicionaisCompra;
                notaProduto.OutrosValoresComerciaisCompra = item.OutrosValoresComerciaisCompra;
                notaProduto.ValorCDO = item.ValorCDO;
                notaProduto.ValorFETHAB = item.ValorFETHAB;
                notaProduto.ValorIMAFIR = item.ValorIMAFIR;
                notaProduto.ValorFUNDERSUL = item.ValorFUNDERSUL;
                notaProduto.ValorFUNDEMS = item.ValorFUNDEMS;
                notaProduto.NumeroDI = item.NumeroDI;
                notaProduto.DataDI = item.DataDI;
                notaProduto.LocalDesembaraco = item.LocalDesembaraco;
                notaProduto.UFDesembaraco = item.UFDesembaraco;
                notaProduto.DataDesembaraco = item.DataDesembaraco;
                notaProduto.ValorII = item.ValorII;
                notaProduto.NumeroDrawback = item.NumeroDrawback;
                notaProduto.ViaTransporte = item.ViaTransporte;
                notaProduto.FormaIntermediacao = item.FormaIntermediacao;
                notaProduto.NumeroRegistroExportacao = item.NumeroRegistroExportacao;
                notaProduto.DesconsiderarIcmsDesoneradoTotalNF = item.DesconsiderarIcmsDesoneradoTotalNF;
                notaProduto.NumeroAdicao = item.NumeroAdicao;
                notaProduto.NumeroSequencialAdicao = item.NumeroSequencialAdicao;
                notaProduto.CodigoFabricante = item.CodigoFabricante;
                notaProduto.ValorBaseCalculoII = item.ValorBaseCalculoII;
                notaProduto.ValorDespesaAduaneira = item.ValorDespesaAduaneira;
                notaProduto.ValorAFRMM = item.ValorAFRMM;
               

                // Validation runs after every field is copied, so it sees the new values. A
                // failure here throws before the row is marked modified, but the copied values
                // remain on the tracked entity.
                notaProduto.Validar(tipo, _db);
                // Marking the whole entity Modified makes the update write every mapped column,
                // not only the ones that changed.
                _db.Entry(notaProduto).State = System.Data.Entity.EntityState.Modified;

                if (persisteEntidade)
                    _db.SaveChanges();
                return notaProduto;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule errors are caught and re-thrown, with the same message and
                // the original as inner exception; any other exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        /// <summary>
        /// Applies every item first and saves them in one SaveChanges. Items run in list order, and
        /// the first failing item stops the loop before the save, so nothing from this call is
        /// written, though earlier items stay modified in the context. An empty list still calls
        /// SaveChanges, and a null list throws.
        /// </summary>
        public void Gravar(List<MV_NotaItemImpostos> itens)
        {
            itens.ForEach((item) =>
            {
                Gravar(item, false);
            });
            _db.SaveChanges();
        }
    }
}
