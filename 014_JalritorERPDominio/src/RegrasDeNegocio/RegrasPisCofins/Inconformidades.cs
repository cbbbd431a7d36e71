/*
 * Checks a set of Pis/Cofins values (CSTs, rates, and the credit, contribution and natureza de
 * receita codes) and appends a RegraInvalida for each rule they break. Each entry is tagged with
 * the matching MV_RegrasPisCofins property. All checks live in Verifica and run only when the EFD
 * Pis/Cofins plan is active and enabled in ConfGeral. The public overloads differ in where results
 * go: the first two fill the inherited list and then call VerificaInconformidades, while the third
 * fills a list supplied by the caller.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins
{
    public class Inconformidades : EntidadeRNInconformidade
    {
        private DataBaseEntities _db;

        public Inconformidades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Verifica inconformidades das regras Pis Cofins
        /// </summary>
        public void VerificaInconformidadesApuracao(FiltrosInconformidades filtros)
        {            
            Verifica(filtros, _inconformidades);            

            VerificaInconformidades();
        }

        /// <summary>
        /// Verifica inconformidades das regras Pis Cofins em massa
        /// </summary>
        public void VerificaInconformidadesApuracao(List<FiltrosInconformidades> filtros)
        {
            // VerificaInconformidades is called once per filter, not once at the end.
            foreach (var filtro in filtros)
            {
                Verifica(filtro, _inconformidades);

                VerificaInconformidades();
            }
        }

        /// <summary>
        /// The parameter shadows the inherited list, so findings go only to the caller's list and
        /// VerificaInconformidades is not called.
        /// </summary>
        public void VerificaInconformidadesApuracao(FiltrosInconformidades filtros, IList<RegraInvalida> _inconformidades)
        {
            Verifica(filtros, _inconformidades);
        }

        /// <summary>
        /// Regras a serem verificadas
        /// </summary>
        private void Verifica(FiltrosInconformidades filtros, IList<RegraInvalida> _inconformidades)
        {
            //Pis Cofins
            if (_db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Portal_EFD_Pis_Cofins) && _db.ConfGeral.UtilizaEFDPisCofins == 1)
            {
                // Every check below runs only after the plan gate has passed; otherwise no finding
                // is added. Example: CSTPis 1 with CSTCofins 2 is flagged here.
                if (filtros.CSTCofins != filtros.CSTPis)
                    _inconformidades.Add(new RegraInvalida("Pis Cofins, CST para PIS está diferente da CST para o COFINS!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CSTPis)));                

                // Compares presence, not values. PIS 2 with COFINS 0 gives true != false and is
                // flagged, while PIS 2 with COFINS 3 passes.
                if (((filtros.AliquotaPis > 0) != (filtros.AliquotaCofins > 0)))
                    _inconformidades.Add(new RegraInvalida("Pis Cofins, quando informado aliquota, deve existir para o PIS e COFINS!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.AliquotaPIS)));                

                // The lower bound is exclusive, so this covers CSTs 68 to 74. For example, CSTPis
                // 70 with rate 2 is flagged.
                if (filtros.AliquotaPis > 0 && (filtros.CSTPis > 67) && (filtros.CSTPis <= 74))
                    _inconformidades.Add(new RegraInvalida("Pis Cofins, informado uma alíquota para uma CST de entrada Isenta/Imune/Não Tributada/Com Suspensão!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CSTPis)));

                // Inclusive range 4 to 9; both of these checks test only the PIS CST and rate.
                if (filtros.AliquotaPis > 0 && (filtros.CSTPis >= 4) && (filtros.CSTPis <= 9))
                    _inconformidades.Add(new RegraInvalida("Pis Cofins, informado uma alíquota para uma CST de saída Isenta/Imune/Não Tributada/Com Suspensão!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CSTPis)));

                // Origin CadastroNatureza skips the rate-required and natureza de receita checks
                // and tests the credit codes without requiring a rate.
                if (filtros.Origem != OrigemPisCofins.CadastroNatureza)
                {
                    // Reads as either range, 1 to 3 or 50 to 67, combined with a zero rate. For
                    // example, CSTPis 2 with rate 0 is flagged.
                    if ((filtros.CSTPis >= 1 && filtros.CSTPis <= 3 || filtros.CSTPis >= 50 && filtros.CSTPis <= 67) && filtros.AliquotaPis == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera crédito/tributo deve ser informado uma alíquota!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.AliquotaPIS)));

                    // Applies only when a rate is present, since a credit CST with zero rate is
                    // already caught by the previous check.
                    if (filtros.CSTPis >= 50 && filtros.CSTPis <= 67 && filtros.AliquotaPis > 0 && filtros.CodigoTipoCredito == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera crédito e uma alíquota, deve ser informado o tipo do código do crédito!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CodTipoCreditoPisCofins)));

                    if (filtros.CSTPis >= 50 && filtros.CSTPis <= 67 && filtros.AliquotaPis > 0 && filtros.CodigoBaseCalculoCredito == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera crédito e uma alíquota, deve ser informado o código da base de cálculo do crédito!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.BaseCalculoCreditoPisCofins)));

                    if (filtros.CSTPis >= 1 && filtros.CSTPis <= 3 && filtros.CodigoContribuicao == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera contribuição, deve ser informado o código da contribuição!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CodigoContribuicaoSocial)));

                    // Precedence groups this as CSTs 4 to 9 at any rate, or CST 49 only with a
                    // zero rate, and then a missing code. For example, CSTPis 49 with rate 2
                    // passes, while CSTPis 6 with rate 2 and no natureza code is flagged.
                    if ((filtros.CSTPis >= 4 && filtros.CSTPis <= 9 || filtros.CSTPis == 49 && filtros.AliquotaPis == 0) && filtros.CodigoNaturezaReceita == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST de Isenção/Não Contribuição, deve ser informado o código da natureza da receita!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.NaturezaReceitaPisCofins)));
                }
                else
                {                    
                     // Same credit-code checks as above but without the rate condition, so CSTPis
                     // 55 with rate 0 and no credit type is flagged.
                     if (filtros.CSTPis >= 50 && filtros.CSTPis <= 67 && filtros.CodigoTipoCredito == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera crédito, deve ser informado o tipo do código do crédito!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CodTipoCreditoPisCofins)));

                    if (filtros.CSTPis >= 50 && filtros.CSTPis <= 67 && filtros.CodigoBaseCalculoCredito == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera crédito, deve ser informado o código da base de cálculo do crédito!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.BaseCalculoCreditoPisCofins)));

                    if (filtros.CSTPis >= 1 && filtros.CSTPis <= 3 && filtros.CodigoContribuicao == 0)
                        _inconformidades.Add(new RegraInvalida("Pis Cofins, quando usado uma CST que gera contribuição, deve ser informado o código da contribuição!", ReflectionHelper.RecuperaNomeDaPropriedade<MV_RegrasPisCofins>(x => x.CodigoContribuicaoSocial)));
                }
            }
        }
    }
}
