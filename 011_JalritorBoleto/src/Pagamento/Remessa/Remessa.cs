/*
 * Entry point for payment remittance files. Gerar rejects an empty title list and cleans the
 * emitter name for Finnet files. It then dispatches on the bank number to that bank's generator,
 * which picks a layout and returns the file. Unlisted banks raise a business-rule exception.
 */
using Jalritor.Boleto.Pagamento.Remessa.Banrisul;
using Jalritor.Boleto.Pagamento.Remessa.BB;
using Jalritor.Boleto.Pagamento.Remessa.Bradesco;
using Jalritor.Boleto.Pagamento.Remessa.Itau;
using Jalritor.Boleto.Pagamento.Remessa.Santander;
using Jalritor.Boleto.Pagamento.Remessa.Sicredi;
using Jalritor.Boleto.Pagamento.Remessa.Unicred;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Entidades;
using System;

namespace Jalritor.Boleto.Pagamento.Remessa
{
    public class Remessa
    {
        public MV_Arquivo Gerar(MV_RemessaPagamento remessaPagamento)
        {
            // An empty title list is rejected with a plain Exception before any bank is chosen.
            if (remessaPagamento.Titulos.Count == 0)
                throw new Exception("Não foi informado nenhum título para gerar a remessa de pagamentos.");

            // For Finnet, accents and special characters are stripped on the caller's own object,
            // so the change lasts after the call and every layout sees it.
            if (remessaPagamento.TipoArquivo == TipoArquivo.Finnet)
                remessaPagamento.EmitenteBanco.Emi_RazaoSocial = Evvavex.Util.TextoHelper.RemoveCaracteresEspeciais(Evvavex.Util.TextoHelper.RemoveAcentos(remessaPagamento.EmitenteBanco.Emi_RazaoSocial));

            // Literals such as 001 and 033 are ordinary decimal integers in C#; the leading zeros
            // only mirror the three-digit bank code.
            switch (remessaPagamento.EmitenteBanco.NumeroBanco)
            {
                case 001:
                    return new BB.BB().GerarArquivo(remessaPagamento);
                case 033:
                    return new Santander.Santander().GerarArquivo(remessaPagamento);
                case 041:
                    return new Banrisul.Banrisul().GerarArquivo(remessaPagamento);
                case 091:
                    return new Unicred.Unicred().GerarArquivo(remessaPagamento);
                case 237:
                    return new Bradesco.Bradesco().GerarArquivo(remessaPagamento);
                case 341:
                    return new Itau.Itau().GerarArquivo(remessaPagamento);
                case 748:
                    return new Sicredi.Sicredi().GerarArquivo(remessaPagamento);
            }

            // Reached only when no case matched; this is a RegraDeNegocioException rather than a
            // plain Exception.
            throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Banco não habilitado para geração de arquivos de pagamento.");
        }
    }
}
