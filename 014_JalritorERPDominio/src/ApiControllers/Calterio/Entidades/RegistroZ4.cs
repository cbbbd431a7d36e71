using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Total de Ventas Mensuales
    /// </summary>
    class RegistroZ4
    {
        /// <summary>
        /// Número de Identificação NFCE Proprio, foi colocado este
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Subtotoal Acumulado Mes (Seria o registro R04 soma do subtioal mais o desdonto/acrescimo sem o conde cliente cfpf)
        /// </summary>
        public decimal ValorTotalMensal { get; set; }
        /// <summary>
        /// 	
        /// 
        /// Data início do período considerado no cálculo da receita bruta do aplicativo comercial.
        /// 
        /// O mês de referência pode ser preenchido com 01/MM/AAAA (primeiro dia do mês) enquanto a NFC-e correspondente não for emitida.
        /// 
        /// </summary>
        public DateTime DataInicial { get; set; }
        /// <summary>
        ///
        /// Data fim do período considerado no cálculo da receita bruta do aplicativo comercial
        /// 
        /// </summary>
        public DateTime DataFinal { get; set; }
    }
}
