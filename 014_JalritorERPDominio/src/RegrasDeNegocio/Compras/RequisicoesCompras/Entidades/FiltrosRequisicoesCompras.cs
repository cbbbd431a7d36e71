/*
 * Filter carrier for purchase-requisition searches: number, company and status lists, one employee
 * code and an optional Situacao. It also holds a date range, and TipoData selects whether that
 * range applies to the request date or the desired date.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Entidades
{
    public class FiltrosRequisicoesCompras
    {
        public List<int> Numeros { get; set; }

        public List<int> CodEmpresas { get; set; }

        public int CodFuncionarios { get; set; }

        public List<RequisicoesComprasStatus> Status { get; set; }

        public RequisicoesComprasSituacao? Situacao { get; set; }

        public Enumerados.TipoData TipoData { get; set; }

        public DateTime? DataInicial { get; set; }

        public DateTime? DataFinal { get; set; }
    }
}
