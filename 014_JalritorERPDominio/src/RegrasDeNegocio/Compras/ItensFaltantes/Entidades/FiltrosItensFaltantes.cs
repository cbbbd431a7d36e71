/*
 * Filter carrier for missing-item searches: lists of company, brand and item codes, single user,
 * supplier and stock-type codes, and the FiltrarEmpresas flag. No code here applies them.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes.Entidades
{
    public class FiltrosItensFaltantes
    {
        public List<int> CodEmpresas { get; set; }

        public bool FiltrarEmpresas { get; set; }

        public int CodUsuarios { get; set; }

        public int CodFornecedores { get; set; }

        public List<int> CodMarcas { get; set; }

        public List<int> CodItensFaltantes { get; set; }

        public int CodTipoEstoques { get; set; }
    }
}
