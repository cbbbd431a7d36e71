/*
 * Serves as both input and output of GerarRotaEntrega.Gerar. The caller supplies city codes and
 * points, and Gerar returns the same instance updated.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.MapaEntrega.Entidades
{
    public class MV_GerarRotaEntrega
    {
        public int CodExpedicao { get; set; }
        public int CodCidadesOrigem { get; set; }
        public int CodCidadesDestino { get; set; }

        /// <summary>
        /// Gerar changes this list in place, removing points whose city is the origin or the
        /// destination.
        /// </summary>
        public List<DadosPontoIntermediario> PontosIntermediarios { get; set; }
        public string UrlMapa { get; set; }
        public GerarRotaEntrega.DadosJsonMapaWayPoint MapaWayPoints { get; set; }

    }
}
