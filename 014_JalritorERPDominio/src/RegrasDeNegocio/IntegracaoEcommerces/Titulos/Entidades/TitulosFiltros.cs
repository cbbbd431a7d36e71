/*
 * Groups the values for a title search: a date range, a Tipo value and a SomenteComErros flag.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades
{

    public class TitulosFiltros
    {
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public Tipo Tipo { get; set; }
        public bool SomenteComErros { get; set; }

    }

}
