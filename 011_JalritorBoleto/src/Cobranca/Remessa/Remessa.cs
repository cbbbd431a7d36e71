/*
 * Turns a batch of boletos into a bank remessa file. Gerar rejects an empty batch. When the target
 * file type is Finnet, it strips accents and special characters from the issuer and payer name and
 * address fields. It then passes the whole batch to the generator chosen by the first boleto's
 * bank number. Each generator exposes GerarArquivo, and Gerar returns that MV_Arquivo to the
 * caller unchanged. A bank number with no case ends in a business-rule exception.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Boleto.Cobranca.Remessa
{
    public class Remessa
    {
        /// <summary>
        /// The Finnet cleanup assigns back into the iteration variable's members, so the boleto
        /// objects in the caller's list are changed in place rather than copied.
        /// </summary>
        public MV_Arquivo Gerar(Boleto.Cobranca.Entidades.MV_RemessaBoleto remessaBoleto)
        {
            // This check comes first because the dispatch below reads Boletos[0], which would fail
            // on an empty list.
            if (remessaBoleto.Boletos.Count == 0) throw new System.Exception("Não foi informado nenhum boleto para gerar a remessa bancária.");
            // Cleanup runs before dispatch, so whichever generator is chosen only sees the
            // normalised text.
            if (remessaBoleto.TipoArquivo == TipoArquivo.Finnet)
            {
                //---------------------------------------
                //| Finnet não aceita acentos e caracteres especiais nesses campos.
                //---------------------------------------
                foreach (var boleto in remessaBoleto.Boletos)
                {
                    // For each of the seven fields, accents are removed first and the remaining
                    // special characters second. Any other boleto field keeps its original
                    // characters.
                    boleto.Emi_RazaoSocial = TextoHelper.RemoveCaracteresEspeciais(boleto.Emi_RazaoSocial.RemoveAcentos());
                    boleto.Cli_NomeRazaoSocial = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_NomeRazaoSocial.RemoveAcentos());
                    boleto.Cli_Bairro = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_Bairro.RemoveAcentos());
                    boleto.Cli_Cidade = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_Cidade.RemoveAcentos());
                    boleto.Cli_Complemento = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_Complemento.RemoveAcentos());
                    boleto.Cli_Endereco = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_Endereco.RemoveAcentos());
                    boleto.Cli_Estado = TextoHelper.RemoveCaracteresEspeciais(boleto.Cli_Estado.RemoveAcentos());
                }
            }

            // Only the first boleto's NumeroBanco is read, so the entire batch goes to a single
            // generator. Some generators serve more than one number: 8, 33 and 353 share one
            // class.
            switch (remessaBoleto.Boletos[0].NumeroBanco)
            {
                case 1:
                    return new Jalritor.Boleto.Cobranca.Remessa.BB.BB().GerarArquivo(remessaBoleto);
                case 4:
                    return new Jalritor.Boleto.Cobranca.Remessa.BancoNordeste.BancoNordeste().GerarArquivo(remessaBoleto);
                case 8: case 33: case 353:
                    return new Jalritor.Boleto.Cobranca.Remessa.Santander.Santander().GerarArquivo(remessaBoleto);
                case 41:
                    return new Jalritor.Boleto.Cobranca.Remessa.Banrisul.Banrisul().GerarArquivo(remessaBoleto);
                case 84:
                    return new Jalritor.Boleto.Cobranca.Remessa.Sisprime.Sisprime().GerarArquivo(remessaBoleto);
                case 85:
                    return new Jalritor.Boleto.Cobranca.Remessa.Ailos.Ailos().GerarArquivo(remessaBoleto);
                // Both 91 and 136 reach one generator, as do 237 and 712 further down.
                case 91: case 136:
                    return new Jalritor.Boleto.Cobranca.Remessa.Unicred.Unicred().GerarArquivo(remessaBoleto);
                case 99:
                    return new Jalritor.Boleto.Cobranca.Remessa.Uniprime.Uniprime().GerarArquivo(remessaBoleto);
                case 104:
                    return new Jalritor.Boleto.Cobranca.Remessa.Caixa.Caixa().GerarArquivo(remessaBoleto);
                case 133:
                    return new Jalritor.Boleto.Cobranca.Remessa.Cresol.Cresol().GerarArquivo(remessaBoleto);
                case 218:
                    return new Jalritor.Boleto.Cobranca.Remessa.BS2.BS2().GerarArquivo(remessaBoleto);
                case 237: case 712:
                    return new Jalritor.Boleto.Cobranca.Remessa.Bradesco.Bradesco().GerarArquivo(remessaBoleto);
                case 246:
                    return new Jalritor.Boleto.Cobranca.Remessa.ABCBrasil.ABCBrasil().GerarArquivo(remessaBoleto);
                case 274:
                    return new Jalritor.Boleto.Cobranca.Remessa.BMP.BMP().GerarArquivo(remessaBoleto);
                case 329:
                    return new Jalritor.Boleto.Cobranca.Remessa.QI.QI().GerarArquivo(remessaBoleto);
                case 341:
                    return new Jalritor.Boleto.Cobranca.Remessa.Itau.Itau().GerarArquivo(remessaBoleto);
                case 336:
                    return new Jalritor.Boleto.Cobranca.Remessa.C6Bank.C6Bank().GerarArquivo(remessaBoleto);
                case 399:
                    return new Jalritor.Boleto.Cobranca.Remessa.HSBC.HSBC().GerarArquivo(remessaBoleto);
                case 422:
                    return new Jalritor.Boleto.Cobranca.Remessa.Safra.Safra().GerarArquivo(remessaBoleto);
                case 460:
                    return new Jalritor.Boleto.Cobranca.Remessa.Unavanti.Unavanti().GerarArquivo(remessaBoleto);
                case 604:
                    return new Jalritor.Boleto.Cobranca.Remessa.BIB.BIB().GerarArquivo(remessaBoleto);
                case 637:
                    return new Jalritor.Boleto.Cobranca.Remessa.Sofisa.Sofisa().GerarArquivo(remessaBoleto);
                case 643:
                    return new Jalritor.Boleto.Cobranca.Remessa.Pine.Pine().GerarArquivo(remessaBoleto);
                case 655:
                    return new Jalritor.Boleto.Cobranca.Remessa.Votorantim.Votorantim().GerarArquivo(remessaBoleto);
                case 707:
                    return new Jalritor.Boleto.Cobranca.Remessa.Daycoval.Daycoval().GerarArquivo(remessaBoleto);
                case 745:
                    return new Jalritor.Boleto.Cobranca.Remessa.CitiBank.CitiBank().GerarArquivo(remessaBoleto);
                case 748:
                    return new Jalritor.Boleto.Cobranca.Remessa.Sicredi.Sicredi().GerarArquivo(remessaBoleto);
                case 756:                    
                    return new Jalritor.Boleto.Cobranca.Remessa.Sicoob.Sicoob().GerarArquivo(remessaBoleto);
                // A bank number not listed above raises RegraDeNegocioException with a user-facing
                // message rather than returning an empty file.
                default:
                    throw new RegraDeNegocioException("Banco não habilitado para geração de arquivos de cobrança.");
            }
        }
    }
}
