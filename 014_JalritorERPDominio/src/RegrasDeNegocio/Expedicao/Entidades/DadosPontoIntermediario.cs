/*
 * Holds one stop of a delivery route together with the data shown for it, and can turn itself into
 * a map marker.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades
{
    [Serializable]
    public class DadosPontoIntermediario
    {
        public string Descricao { get; set; }
        public int CodCidades { get; set; }
        public int CodPedidos { get; set; }
        public string Cliente { get; set; }
        public string EnderecoWayPoint { get; set; }
        public string Peso { get; set; }
        public string Conteudo { get; set; }
        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
        public decimal LatCliente { get; set; }
        public decimal LngCliente { get; set; }
        public string Info { get; set; }
        public string Icon { get; set; }
        /// <summary>
        /// GerarRotaEntrega.Gerar fills this in. It matches a point on LatCliente, LngCliente and
        /// Descricao and gives it a 1-based visiting order. It stays 0 when no optimized order is
        /// returned.
        /// </summary>
        public int PosicaoOtimizada { get; set; }

        /// <summary>
        /// The marker uses Lat and Lng. Route building uses LatCliente and LngCliente instead, so
        /// the two pairs can point to different places.
        /// </summary>
        public Marker GerarMarker()
        {
            return new Marker
            {
                Lat = Lat,
                Lng = Lng,
                Icon = Icon,
                Info = Info
            };
        }
    }
}
