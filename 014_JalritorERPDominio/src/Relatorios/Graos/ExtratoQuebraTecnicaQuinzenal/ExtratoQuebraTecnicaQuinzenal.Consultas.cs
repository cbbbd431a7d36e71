/*
 * Loads the depositor's grain movements for the statement into two lists: approved weighings into
 * Romaneios and normal fiscal notes into Notas. Both read filtros for the companies, depositor,
 * product, period and harvest. Both read Produto for the sack weight, so filtros and Produto must
 * be set before either method runs. Each query is run with ToList before it is shaped into
 * MV_ExtratoQuebraTecnicaQuinzenal, so the text joining and ToString calls run in memory. Notes
 * tied to a weighing are left out, so the same grain is not counted twice.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Entidades;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal
{
    public partial class ExtratoQuebraTecnicaQuinzenal
    {
        /// <summary>
        /// The depositor's approved weighings of the product in the companies, in the period or
        /// harvest: the net weight comes in, with the gross weight, moisture, producer's note and
        /// the receiving fee per sack of the company's moisture band the weighing falls in.
        /// </summary>
        private void CarregaRomaneios()
        {
            var romaneios = from rom in db.TAB_Romaneios
                            where filtros.CodEmpresas.Contains(rom.CodEmpresas) && rom.CodClientes == filtros.CodClientes && rom.CodProdutos == filtros.CodProdutos
                                  && rom.Status == (byte)TAB_Status_Romaneios.Aprovado
                            select rom;
            // The period applies only when both dates are given; with only one date there is no
            // date filter. A period and a harvest can apply together.
            if (filtros.DataInicial.HasValue && filtros.DataFinal.HasValue)
            {
                var dataInicial = filtros.DataInicial.Value.Date;
                // The end date is pushed to the next midnight so the whole last day is included.
                // For example, a start of 01/03 10:00 and an end of 15/03 select from 01/03 00:00
                // up to, but not including, 16/03 00:00. A weighing at 15/03 18:00 is therefore
                // included.
                var dataFinal = filtros.DataFinal.Value.Date.AddDays(1);
                romaneios = romaneios.Where(rom => rom.DataEmissao >= dataInicial && rom.DataEmissao < dataFinal);
            }
            // A harvest of 0 or less leaves the harvest unfiltered.
            if (filtros.Safra > 0)
                romaneios = romaneios.Where(rom => rom.Safra == filtros.Safra);

            // The fee is taken from the company's moisture band for the weighing's moisture type
            // whose range holds the moisture, both ends inclusive. If no band matches, or the
            // moisture is null, the fee is 0. Null weights become 0 and a null NFP becomes "". The
            // other kind's number is filled with "0".
            Romaneios = romaneios.Select(rom => new
            {
                rom.Numero,
                rom.NFP,
                rom.DataEmissao,
                PesoLiquido = rom.PesoLiquido ?? 0,
                PesoBruto = rom.PesoBruto ?? 0,
                Umidade = rom.PercentualUmidade ?? 0,
                TaxaRecebimentoSC = db.TAB_Umidade.Where(u => u.CodEmpresas == rom.CodEmpresas && u.CodCulturasTiposUmidade == rom.CodCulturasTiposUmidade
                                                              && u.PercentualInicial <= rom.PercentualUmidade && u.PercentualFinal >= rom.PercentualUmidade)
                                                  .Select(u => u.ValorTaxaRecebimentoSC).FirstOrDefault() ?? 0
            }).ToList().Select(rom => new MV_ExtratoQuebraTecnicaQuinzenal
            {
                TipoMovimento = TipoMovimento.Romaneio,
                NumeroRomaneio = rom.Numero.ToString(),
                NumeroNota = "0",
                NFP = rom.NFP ?? "",
                Data = rom.DataEmissao,
                Quantidade = rom.PesoLiquido,
                QuantidadeBruta = rom.PesoBruto,
                Umidade = rom.Umidade,
                ValorTaxaRecebimentoSC = rom.TaxaRecebimentoSC,
                TipoNatureza = "",
                PesoSaco = Produto.PesoSaco,
                Historico = "Romaneio " + rom.Numero
            }).ToList();
        }

        /// <summary>
        /// The depositor's normal notes of the product in the companies, in the period or harvest,
        /// that no weighing already brought in: entry notes add their net quantity, exit notes take
        /// it out. A purchase note counts as grain received (no operation type); any other shows
        /// its operation's description.
        /// </summary>
        private void CarregaNotas()
        {
            // The product is checked on the note line, while the company and depositor are checked
            // on the note. Only notes with Situacao "N" are read. A note that any weighing points
            // to through CodNotas is skipped.
            var notas = from itn in db.TAB_NotasItens
                        join nt in db.TAB_Notas on itn.CodNotas equals nt.Cod
                        join nat in db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        where filtros.CodEmpresas.Contains(nt.CodEmpresas) && nt.CodClientes == filtros.CodClientes && itn.CodProdutos == filtros.CodProdutos
                              && nt.Situacao == "N" && !db.TAB_Romaneios.Any(rom => rom.CodNotas == nt.Cod)
                        select new { itn, nt, nat };
            if (filtros.DataInicial.HasValue && filtros.DataFinal.HasValue)
            {
                var dataInicial = filtros.DataInicial.Value.Date;
                var dataFinal = filtros.DataFinal.Value.Date.AddDays(1);
                notas = notas.Where(x => x.nt.DataEmissao >= dataInicial && x.nt.DataEmissao < dataFinal);
            }
            // The harvest is checked on the note line's Safra.
            if (filtros.Safra > 0)
                notas = notas.Where(x => x.itn.Safra == filtros.Safra);

            // When Tipo is true the note is an exit: 500 becomes -500 and the gross quantity is 0.
            // Entries copy their net quantity as gross, cast to int. A purchase entry has an empty
            // operation type. Any other note shows its operation's description, with a null
            // description becoming "".
            Notas = notas.Select(x => new
            {
                x.nt.NumeroNota,
                x.nt.DataEmissao,
                Saida = x.nt.Tipo ?? false,
                Compra = x.nat.CompraMercadorias ?? false,
                Natureza = x.nat.Descricao,
                x.itn.QuantidadeLiquida
            }).ToList().Select(x => new MV_ExtratoQuebraTecnicaQuinzenal
            {
                TipoMovimento = TipoMovimento.NotaFiscal,
                NumeroRomaneio = "0",
                NumeroNota = x.NumeroNota.ToString(),
                NFP = "0",
                Data = x.DataEmissao,
                Quantidade = x.Saida ? -x.QuantidadeLiquida : x.QuantidadeLiquida,
                QuantidadeBruta = x.Saida ? 0 : (int)x.QuantidadeLiquida,
                TipoNatureza = !x.Saida && x.Compra ? "" : x.Natureza ?? "",
                PesoSaco = Produto.PesoSaco,
                Historico = "NF " + x.NumeroNota + " - " + x.Natureza
            }).ToList();
        }
    }
}
