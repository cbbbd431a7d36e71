/*
 * Loads one nature-of-operation row by its code from db.TAB_NaturezaOperacao and copies its fiscal
 * settings into a new Venda.NaturezaOperacao. These settings cover CFOPs, CSTs, PIS/COFINS, IPI,
 * NFSe retentions and state fund flags. It also finds which of the fifteen TipoEstoque columns
 * holds "-" and returns that slot number through an out parameter. If the row's own columns have
 * no "-" and the row is a goods sale, a future-delivery purchase or a return tied to an origin
 * note, it uses an active future-delivery remittance row instead. If that also gives no slot, it
 * returns slot 1.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Impostos.Cadastros;
using Jalritor.Integracoes;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    public partial class CalculoImpostos
    {
        /// <summary>
        /// Must run after db and Venda are usable, because it queries db and overwrites
        /// Venda.NaturezaOperacao. tipoEstoqueSaida always comes back as a value from 1 to 15: the
        /// first slot marked "-" in this row, then in the fallback row, then 1.
        /// </summary>
        private void CarregarDadosNaturezaOperacao(int codNaturezaOperacao, out int tipoEstoqueSaida)
        {
            // A zero code is rejected before any query runs. The message is the same one used when
            // the row is not found, so the caller gets one exception type and text for both cases.
            if (codNaturezaOperacao == 0)
                throw new RegraDeNegocioException("Natureza de operação não informada para calcular os impostos.");

            // The out parameter has to be assigned on every path. Its value 0 also serves as the
            // "no slot found yet" marker that the two checks further down rely on.
            tipoEstoqueSaida = 0;

            // The projection pulls only the columns this method reads. FirstOrDefault gives null
            // when no row has this code, and that null is handled just below.
            var natureza = (from nat in db.TAB_NaturezaOperacao
                            where nat.Cod == codNaturezaOperacao
                            select new
                            {
                                nat.Cod,
                                nat.Tipo,
                                nat.CFOPDentro,
                                nat.CFOPFora,
                                nat.CFOPDentroST,
                                nat.CFOPForaST,
                                nat.CFOPDentroServicos,
                                nat.CFOPForaServicos,
                                nat.VendaMercadorias,
                                nat.DevolucaoNotaOrigem,
                                nat.RemessaEntregaFutura,
                                nat.CompraEntregaFutura,
                                nat.GeraDiferencialAliquota,
                                nat.CSTDentro,
                                nat.CSTFora,
                                nat.CSOSNDentro,
                                nat.CSOSNFora,
                                nat.Pis,
                                nat.Cofins,
                                nat.CSTPis,
                                nat.CSTCofins,
                                nat.CodTipoCreditoPisCofins,
                                nat.NaturezaReceitaPisCofins,
                                nat.BaseCalculoCreditoPisCofins,
                                nat.NaoCalculaIPI,
                                nat.CSTIPI,
                                nat.CodigoEnquadramentoIPI,
                                nat.IncluirIPIBaseICMS,
                                nat.CodigoContribuicaoSocial,
                                nat.CalcularDiferencialAliquota,
                                nat.Mensagem,
                                nat.FinalidadeNFe,
                                nat.NFSeCalcularISSQN,
                                nat.NFSeReterISSQN,
                                nat.NFSeReterPisCofins,
                                nat.NFSeReterCSLL,
                                nat.NFSeReterIRRF,
                                nat.NFSeReterINSS,
                                nat.NFSeNaoConsiderarDeducoesBaseCalculoINSS,
                                nat.NFSeNaoConsiderarDeducoesBaseCalculoISSQN,
                                nat.NFSeNaoConsiderarDeducoesBaseCalculoIRRF,
                                nat.NFSeNaoConsiderarDeducoesBaseCalculoCSLL,
                                nat.PercentualDeducao,
                                nat.CalcularCDO,
                                nat.DescontarFETHAB,
                                nat.DescontarIMAFIR,
                                nat.CalcularFUNDERSUL,
                                nat.CalcularFUNDEMS,
                                nat.DescontarFUNDEINFRA,
                                nat.DescontarIAGRO,
                                nat.TipoEstoque1,
                                nat.TipoEstoque2,
                                nat.TipoEstoque3,
                                nat.TipoEstoque4,
                                nat.TipoEstoque5,
                                nat.TipoEstoque6,
                                nat.TipoEstoque7,
                                nat.TipoEstoque8,
                                nat.TipoEstoque9,
                                nat.TipoEstoque10,
                                nat.TipoEstoque11,
                                nat.TipoEstoque12,
                                nat.TipoEstoque13,
                                nat.TipoEstoque14,
                                nat.TipoEstoque15,
                                nat.CalcularFundoReformaRS,
                                nat.PercentualFundoReformaRS,
                                nat.NaoCalculaFCP
                            }).FirstOrDefault();

            // A code that points to no row fails here with the same exception as a zero code.
            if (natureza == null)
                throw new RegraDeNegocioException("Natureza de operação não informada para calcular os impostos.");

            // Each call builds a new instance, so no setting from an earlier load survives on
            // Venda. Every field assigned below comes from the row just read.
            Venda.NaturezaOperacao = new NaturezaOperacao();

            Venda.NaturezaOperacao.Cod = natureza.Cod;
            // Tipo is a nullable flag, and only true maps to Saida. For example, a null Tipo
            // becomes false through GetValueOrDefault, which gives Entrada.
            Venda.NaturezaOperacao.Tipo = !natureza.Tipo.GetValueOrDefault() ? TipoNaturezaOperacao.Entrada : TipoNaturezaOperacao.Saida;
            Venda.NaturezaOperacao.CFOPDentroUF = natureza.CFOPDentro;
            Venda.NaturezaOperacao.CFOPForaUF = natureza.CFOPFora;
            Venda.NaturezaOperacao.CFOPDentroUFST = natureza.CFOPDentroST;
            Venda.NaturezaOperacao.CFOPForaUFST = natureza.CFOPForaST;
            Venda.NaturezaOperacao.CFOPDentroUFServico = natureza.CFOPDentroServicos;
            Venda.NaturezaOperacao.CFOPForaUFServico = natureza.CFOPForaServicos;
            // For the nullable boolean flags that use GetValueOrDefault from here on, a null
            // column becomes false. An unset flag therefore switches its behaviour off.
            Venda.NaturezaOperacao.VendaMercadorias = natureza.VendaMercadorias.GetValueOrDefault();
            Venda.NaturezaOperacao.DevolucaoNotaOrigem = natureza.DevolucaoNotaOrigem.GetValueOrDefault();
            Venda.NaturezaOperacao.RemessaEntregaFutura = natureza.RemessaEntregaFutura.GetValueOrDefault();
            Venda.NaturezaOperacao.GeraDiferencialAliquota = natureza.GeraDiferencialAliquota.GetValueOrDefault();
            Venda.NaturezaOperacao.CSTDentroEstado = natureza.CSTDentro;
            Venda.NaturezaOperacao.CSTForaEstado = natureza.CSTFora;
            Venda.NaturezaOperacao.CSOSNDentroEstado = natureza.CSOSNDentro;
            Venda.NaturezaOperacao.CSOSNForaEstado = natureza.CSOSNFora;
            Venda.NaturezaOperacao.TributadoPis = natureza.Pis.GetValueOrDefault();
            Venda.NaturezaOperacao.TributadoCofins = natureza.Cofins.GetValueOrDefault();
            Venda.NaturezaOperacao.CSTPis = natureza.CSTPis;
            Venda.NaturezaOperacao.CSTCofins = natureza.CSTCofins;
            // The stored numeric code is turned into the TipoCreditoPisCofins enum by the
            // RetornaEnum helper. The same helper is used for CodigoContribuicaoSocial and
            // FinalidadeNFe further down.
            Venda.NaturezaOperacao.TipoCreditoPisCofins = natureza.CodTipoCreditoPisCofins.RetornaEnum<TipoCreditoPisCofins>();
            Venda.NaturezaOperacao.NaturezaReceitaPisCofins = natureza.NaturezaReceitaPisCofins;
            Venda.NaturezaOperacao.BaseCalculoCreditoPisCofins = natureza.BaseCalculoCreditoPisCofins.Decimal();
            Venda.NaturezaOperacao.NaoCalculaIPI = natureza.NaoCalculaIPI.GetValueOrDefault();
            Venda.NaturezaOperacao.NaoCalculaFCP = natureza.NaoCalculaFCP.GetValueOrDefault();
            Venda.NaturezaOperacao.CSTIPI = natureza.CSTIPI;
            // This column is numeric, not boolean, and only the value 1 turns the setting on. For
            // example, null becomes 0 and gives false, and 2 also gives false.
            Venda.NaturezaOperacao.IncluirIPIBaseICMS = natureza.IncluirIPIBaseICMS.GetValueOrDefault() == 1;
            Venda.NaturezaOperacao.CodigoEnquadramentoIPI = natureza.CodigoEnquadramentoIPI.Int();
            Venda.NaturezaOperacao.CodigoContribuicaoSocial = natureza.CodigoContribuicaoSocial.RetornaEnum<CodigoContribuicaoSocial>();
            Venda.NaturezaOperacao.CalcularDiferencialAliquota = natureza.CalcularDiferencialAliquota.GetValueOrDefault();
            Venda.NaturezaOperacao.MensagemFiscal = natureza.Mensagem;
            // A null FinalidadeNFe defaults to 1 before it is widened to int and converted to
            // FinalidadeNF. For example, null becomes 1, and a stored 4 stays 4.
            Venda.NaturezaOperacao.FinalidadeNFe = ((int)natureza.FinalidadeNFe.GetValueOrDefault((byte)1)).RetornaEnum<FinalidadeNF>();
            // NFSeCalcularISSQN is passed through as read, with no GetValueOrDefault. In contrast,
            // NFSeReterISSQN and NFSeReterPisCofins collapse null to false. The same pass-through
            // applies to the CSLL, INSS and IRRF retention settings and to the deduction flags
            // that follow.
            Venda.NaturezaOperacao.NFSeCalcularISSQN = natureza.NFSeCalcularISSQN;
            Venda.NaturezaOperacao.NFSeReterISSQN = natureza.NFSeReterISSQN.GetValueOrDefault();
            Venda.NaturezaOperacao.NFSeReterPisCofins = natureza.NFSeReterPisCofins.GetValueOrDefault();
            Venda.NaturezaOperacao.NFSeReterCSLL = natureza.NFSeReterCSLL;
            Venda.NaturezaOperacao.NFSeReterINSS = natureza.NFSeReterINSS;
            Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoINSS = natureza.NFSeNaoConsiderarDeducoesBaseCalculoINSS;
            Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoISSQN = natureza.NFSeNaoConsiderarDeducoesBaseCalculoISSQN;
            Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoIRRF = natureza.NFSeNaoConsiderarDeducoesBaseCalculoIRRF;
            Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoCSLL = natureza.NFSeNaoConsiderarDeducoesBaseCalculoCSLL;
            Venda.NaturezaOperacao.NFSeReterIRRF = natureza.NFSeReterIRRF;
            // The deduction percentage goes through the Decimal helper, in the same way as
            // BaseCalculoCreditoPisCofins above.
            Venda.NaturezaOperacao.PercentualDeducao = natureza.PercentualDeducao.Decimal();
            Venda.NaturezaOperacao.CalcularCDO = natureza.CalcularCDO.GetValueOrDefault();
            Venda.NaturezaOperacao.DescontarFETHAB = natureza.DescontarFETHAB.GetValueOrDefault();
            Venda.NaturezaOperacao.DescontarIMAFIR = natureza.DescontarIMAFIR.GetValueOrDefault();
            Venda.NaturezaOperacao.DescontarIAGRO = natureza.DescontarIAGRO.GetValueOrDefault();
            Venda.NaturezaOperacao.DescontarFUNDEINFRA = natureza.DescontarFUNDEINFRA.GetValueOrDefault();
            Venda.NaturezaOperacao.CalcularFUNDERSUL = natureza.CalcularFUNDERSUL.GetValueOrDefault();
            Venda.NaturezaOperacao.CalcularFUNDEMS = natureza.CalcularFUNDEMS.GetValueOrDefault();
            // The percentage is kept only when CalcularFundoReformaRS is true. For example, if the
            // flag is false or null and the stored percentage is 2.5, the value assigned is 0.
            Venda.NaturezaOperacao.PercentualFundoReformaRS = natureza.CalcularFundoReformaRS.GetValueOrDefault() ? natureza.PercentualFundoReformaRS : 0;

            #region Armazena no variável o versor do estoque

            // The slots are checked in order from 1 to 15, and the first one equal to "-" wins.
            // For example, if TipoEstoque1 to TipoEstoque3 are not "-" and TipoEstoque4 is "-",
            // the result is 4, even if later slots also hold "-".
            if (natureza.TipoEstoque1.Equals("-"))
                tipoEstoqueSaida = 1;
            else if (natureza.TipoEstoque2.Equals("-"))
                tipoEstoqueSaida = 2;
            else if (natureza.TipoEstoque3.Equals("-"))
                tipoEstoqueSaida = 3;
            else if (natureza.TipoEstoque4.Equals("-"))
                tipoEstoqueSaida = 4;
            else if (natureza.TipoEstoque5.Equals("-"))
                tipoEstoqueSaida = 5;
            else if (natureza.TipoEstoque6.Equals("-"))
                tipoEstoqueSaida = 6;
            else if (natureza.TipoEstoque7.Equals("-"))
                tipoEstoqueSaida = 7;
            else if (natureza.TipoEstoque8.Equals("-"))
                tipoEstoqueSaida = 8;
            else if (natureza.TipoEstoque9.Equals("-"))
                tipoEstoqueSaida = 9;
            else if (natureza.TipoEstoque10.Equals("-"))
                tipoEstoqueSaida = 10;
            else if (natureza.TipoEstoque11.Equals("-"))
                tipoEstoqueSaida = 11;
            else if (natureza.TipoEstoque12.Equals("-"))
                tipoEstoqueSaida = 12;
            else if (natureza.TipoEstoque13.Equals("-"))
                tipoEstoqueSaida = 13;
            else if (natureza.TipoEstoque14.Equals("-"))
                tipoEstoqueSaida = 14;
            else if (natureza.TipoEstoque15.Equals("-"))
                tipoEstoqueSaida = 15;

            //Caso não encontre o versor ("-") na natureza, verifica na natureza de remessa para entrega futura ativa
            if (tipoEstoqueSaida == 0 && (natureza.VendaMercadorias.GetValueOrDefault() || natureza.CompraEntregaFutura.GetValueOrDefault() || natureza.DevolucaoNotaOrigem.GetValueOrDefault()))
            {
                // This query runs only when the row's own slots gave no "-" and the row is a goods
                // sale, a future-delivery purchase or a return tied to an origin note. It takes a
                // row flagged RemessaEntregaFutura whose Inativo is false or null. The query has
                // no ordering, so when several rows match, the database decides which one is used.
                var naturezaEntraga = (from nat in db.TAB_NaturezaOperacao
                                       where nat.RemessaEntregaFutura == true && (nat.Inativo ?? false) == false
                                       select new
                                       {
                                           nat.TipoEstoque1,
                                           nat.TipoEstoque2,
                                           nat.TipoEstoque3,
                                           nat.TipoEstoque4,
                                           nat.TipoEstoque5,
                                           nat.TipoEstoque6,
                                           nat.TipoEstoque7,
                                           nat.TipoEstoque8,
                                           nat.TipoEstoque9,
                                           nat.TipoEstoque10,
                                           nat.TipoEstoque11,
                                           nat.TipoEstoque12,
                                           nat.TipoEstoque13,
                                           nat.TipoEstoque14,
                                           nat.TipoEstoque15
                                       }).FirstOrDefault();

                // If no active remittance row exists, tipoEstoqueSaida stays 0 and the default
                // below applies.
                if (naturezaEntraga != null)
                {
                    // This is the same first-match scan as above, run on the fallback row. If this
                    // row also has no "-", the value stays 0.
                    if (naturezaEntraga.TipoEstoque1.Equals("-"))
                        tipoEstoqueSaida = 1;
                    else if (naturezaEntraga.TipoEstoque2.Equals("-"))
                        tipoEstoqueSaida = 2;
                    else if (naturezaEntraga.TipoEstoque3.Equals("-"))
                        tipoEstoqueSaida = 3;
                    else if (naturezaEntraga.TipoEstoque4.Equals("-"))
                        tipoEstoqueSaida = 4;
                    else if (naturezaEntraga.TipoEstoque5.Equals("-"))
                        tipoEstoqueSaida = 5;
                    else if (naturezaEntraga.TipoEstoque6.Equals("-"))
                        tipoEstoqueSaida = 6;
                    else if (naturezaEntraga.TipoEstoque7.Equals("-"))
                        tipoEstoqueSaida = 7;
                    else if (naturezaEntraga.TipoEstoque8.Equals("-"))
                        tipoEstoqueSaida = 8;
                    else if (naturezaEntraga.TipoEstoque9.Equals("-"))
                        tipoEstoqueSaida = 9;
                    else if (naturezaEntraga.TipoEstoque10.Equals("-"))
                        tipoEstoqueSaida = 10;
                    else if (naturezaEntraga.TipoEstoque11.Equals("-"))
                        tipoEstoqueSaida = 11;
                    else if (naturezaEntraga.TipoEstoque12.Equals("-"))
                        tipoEstoqueSaida = 12;
                    else if (naturezaEntraga.TipoEstoque13.Equals("-"))
                        tipoEstoqueSaida = 13;
                    else if (naturezaEntraga.TipoEstoque14.Equals("-"))
                        tipoEstoqueSaida = 14;
                    else if (naturezaEntraga.TipoEstoque15.Equals("-"))
                        tipoEstoqueSaida = 15;
                }
            }

            // This is the final default, so every path returns a valid slot. For example, a row
            // that is not a sale, purchase or return and has no "-" in any slot returns 1.
            if (tipoEstoqueSaida == 0)
                tipoEstoqueSaida = 1;

            #endregion
        }
    }
}
