/*
 * Picks a return-file parser from the bank number in the filter parameters and returns the titles
 * it reads. CarregarArquivo first stores the filters in the static property that every parser
 * reads, and only then builds the parser, so these two steps must stay in this order. The two
 * static helpers give parsers shared code lists: movement codes that count as write-offs, and
 * liquidation codes per layout, where a configured list overrides per-bank defaults.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using BancosBase = Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.BancosBase;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos
{
    public class Arquivos
    {
        internal List<MV_Titulos> CarregarArquivo(MV_FiltrosParametros filtrosParametros)
        {
            BancosBase.DefinirFiltros(filtrosParametros);

            // Values are factories, so only the parser for the matched bank is built. Several
            // numbers share a parser: 8, 33 and 353 build Santander, 91 and 136 build Unicred, and
            // 237 and 712 build Bradesco.
            var retorno = new Dictionary<int, System.Func<BancosBase>> {
                { 1, () => new Bancos.BB() },
                { 4, () => new Bancos.BancoNordeste() },
                { 8, () => new Bancos.Santander() },
                { 33, () => new Bancos.Santander() },
                { 353, () => new Bancos.Santander() },
                { 41, () => new Bancos.Banrisul() },
                { 84, () => new Bancos.Sisprime() },
                { 85, () => new Bancos.AilosViaCred() },
                { 91, () => new Bancos.Unicred() },
                { 136, () => new Bancos.Unicred() },
                { 99, () => new Bancos.Uniprime() },
                { 104, () => new Bancos.CaixaFederal() },
                { 133, () => new Bancos.Cresol() },
                { 218, () => new Bancos.BS2() },
                { 237, () => new Bancos.Bradesco() },
                { 246, () => new Bancos.ABCBrasil() },
                { 274, () => new Bancos.BMP() },
                { 329, () => new Bancos.QITech() },
                { 341, () => new Bancos.Itau() },
                { 336, () => new Bancos.C6Bank() },
                { 399, () => new Bancos.HSBC() },
                { 422, () => new Bancos.Safra() },
                { 460, () => new Bancos.Unavanti() },
                { 604, () => new Bancos.BIB() },
                { 637, () => new Bancos.Sofisa() },
                { 643, () => new Bancos.Pine() },
                { 655, () => new Bancos.Votorantim() },
                { 707, () => new Bancos.Daycoval() },
                { 745, () => new Bancos.CitiBank() },
                { 748, () => new Bancos.Sicredi() },
                { 756, () => new Bancos.Sicoob() },
                { 712, () => new Bancos.Bradesco() },
            };

            // A bank number that is not in the map stops the load with a business-rule exception
            // instead of returning an empty list.
            if (!retorno.TryGetValue(filtrosParametros.NumeroBanco, out var banco)) throw new RegraDeNegocioException("Banco não habilitado para geração de arquivos de cobrança.");

            return banco().Carregar();
        }

        /// <summary>
        /// Builds a fresh list on each call. BB's tariff pass uses it to collect the nosso números
        /// that get no tariff entry.
        /// </summary>
        internal static List<string> CodigosMovimentoBaixa() =>
            new List<string> { "06", "09", "17" };

        internal static MV_CodigosLiquidacao RetornaCodigosLiquidacao(
            string codigosLiquidacaoCadastro,
            List<string> codigosPadrao240 = null,
            List<string> codigosPadrao400 = null)
        {
            var retorno = new MV_CodigosLiquidacao();
            // Blank entries are dropped, the others trimmed and single digits left-padded, so a
            // setting of "6, ,17" or "6, 17" gives "06" and "17". An empty or null setting gives
            // an empty list.
            var codigos = string.IsNullOrWhiteSpace(codigosLiquidacaoCadastro)
                ? new List<string>()
                : codigosLiquidacaoCadastro.Split(',')
                    .Where(x => !string.IsNullOrWhiteSpace(x))
                    .Select(x => x.Trim().PadLeft(2, '0')).ToList();

            // A configured list wins for both layouts, and both properties then share the same
            // list instance. Without one, each layout falls back to its default, or to an empty
            // list when no default is passed. For example, BB with nothing configured gets 06 and
            // 17 for CNAB 240 and 06 and 15 for CNAB 400.
            retorno.CodigosLiquidacao240 = codigos.Any() ? codigos : codigosPadrao240 ?? new List<string>();
            retorno.CodigosLiquidacao400 = codigos.Any() ? codigos : codigosPadrao400 ?? new List<string>();

            return retorno;
        }
    }
}
