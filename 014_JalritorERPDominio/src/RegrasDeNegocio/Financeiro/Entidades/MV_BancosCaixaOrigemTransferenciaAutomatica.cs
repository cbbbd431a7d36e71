/*
 * Plain data holder for a bank name, date and amount with a code; unset values stay 0, "" or
 * DateTime.MinValue.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Entidades
{
    public class MV_BancosCaixaOrigemTransferenciaAutomatica
    {
        public int Cod { get; set; } = 0;
        public string Banco { get; set; } = "";
        public DateTime Data { get; set; } = DateTime.MinValue;
        public decimal Valor { get; set; } = 0.0000M;
    }
}
