/*
 * Carries an occurrence record's fields. Editar tells the save routine to update the record with
 * this Cod instead of inserting a new one.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades
{
    public class MV_FinanceiroOcorrencias
    {
        public int Cod { get; set; }
        public int? CodBancos { get; set; }
        public int? CodFinanceiroTitulos { get; set; }
        public string CodigoBarras { get; set; }
        public string NossoNumero { get; set; }
        public string Ocorrencia { get; set; }
        public DateTime? Data { get; set; }
        public bool Editar { get; set; }
    }
}
