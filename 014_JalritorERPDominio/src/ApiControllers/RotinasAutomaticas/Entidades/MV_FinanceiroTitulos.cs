/*
 * Flat view of one financial title for automatic routines: company, client and note codes with
 * names and e-mail, issue, due and scheduled dates, digitable line, document number, sequence,
 * amount and bank fee, plus online-boleto data and the situation code.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    public class MV_FinanceiroTitulos
    {
        #region Propriedades
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string DescricaoEmpresas { get; set; }
        public int CodClientes { get; set; }
        public int CodNotas { get; set; }
        public string DescricaoClientes { get; set; }
        public string Email { get; set; }
        public DateTime DataEmissao { get; set; }
        public DateTime DataVencimento { get; set; }
        /// <summary>
        /// The dates are non-nullable, so an unset one holds DateTime.MinValue instead of null.
        /// </summary>
        public DateTime DataProgramacao { get; set; }
        public string LinhaDigitavel { get; set; }
        public string NumeroDocumento { get; set; }
        public int Sequencia { get; set; }
        /// <summary>
        /// Valor and TaxaBancaria are separate decimals, and nothing here adds them together.
        /// </summary>
        public decimal Valor { get; set; }
        public decimal TaxaBancaria { get; set; }
        #endregion

        #region Propriedades BoletoOnline
        public string ArquivoBoletoPDF { get; set; }
        public TipoDeIntermediadorPagamento IntermediadorPagamento { get; set; }
        public bool PossuiBoleto { get; set; }
        #endregion

        public int CodFinanceiroTitulosSituacao { get; set; }
        /// <summary>
        /// With no constructor, Telefones is null until assigned.
        /// </summary>
        public List<string> Telefones { get; set; }
    }
}
