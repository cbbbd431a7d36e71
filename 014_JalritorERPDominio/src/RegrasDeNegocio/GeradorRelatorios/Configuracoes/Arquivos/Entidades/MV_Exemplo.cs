/*
 * Plain model with one property per common column type, from text and numbers to dates; only
 * ColunaNullable can be left without a date value.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Entidades
{
    public class MV_Exemplo
    {
        public string ColunaString { get; set; }

        public int ColunaInteger { get; set; }

        public decimal ColunaDecimal { get; set; }

        public bool ColunaBoolean { get; set; }

        public DateTime ColunaDateTime { get; set; }

        public Byte ColunaByte { get; set; }
        
        public DateTime? ColunaNullable { get; set; }
    }
}
