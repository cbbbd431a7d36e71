/*
 * Works out an ordered delivery route for a shipment and writes that order back onto the caller's
 * points. Gerar loads the origin and destination coordinates from TAB_Cidades, removes those
 * cities from the intermediate points, and asks GerarTrajetoGoogle for an optimized trajectory.
 * OtimizaRotaMapa numbers the intermediates from 1 in the returned order and appends the origin
 * and destination, and Gerar copies those numbers to the matching input points. MontaMapaWayPoints
 * then renumbers from 0 and builds the navigation JSON with the waypoint addresses in that order.
 * Both helpers do nothing when no optimized order comes back.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.MapaEntrega.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.MapaEntrega
{
    public class GerarRotaEntrega
    {
        private readonly DataBaseEntities _db;

        public GerarRotaEntrega(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public MV_GerarRotaEntrega Gerar(MV_GerarRotaEntrega dados)
        {
            // Lat and Lng are stored as text. Empty values are filtered out in the query, and the
            // text is turned into decimals only after ToList, in memory. Convert.ToDecimal parses
            // with the current culture and throws on text that is not numeric.
            var cidadesDestinos = _db.TAB_Cidades.Where(cid => (cid.Cod == dados.CodCidadesDestino || cid.Cod == dados.CodCidadesOrigem)
                                                              && !string.IsNullOrEmpty(cid.Lat)
                                                              && !string.IsNullOrEmpty(cid.Lng))
                                                 .Select(cid => new { cid.Cod, cid.Lat, cid.Lng, cid.Descricao, cid.Estado })
                                                 .ToList()
                                                 .Select(cid => new point
                                                 {
                                                     CodCidades = cid.Cod,
                                                     Descricao = cid.Descricao + " - " + cid.Estado,
                                                     EnderecoWayPoint = cid.Descricao + ", " + cid.Estado,
                                                     location = new location { latLng = new latLng { latitude = Convert.ToDecimal(cid.Lat), longitude = Convert.ToDecimal(cid.Lng) } }
                                                 }).ToList();

            var cidadeOrigem = cidadesDestinos.FirstOrDefault(x => x.CodCidades == dados.CodCidadesOrigem);
            var cidadeDestino = cidadesDestinos.FirstOrDefault(x => x.CodCidades == dados.CodCidadesDestino);

            // This is reached when the code does not exist or the city has no coordinates.
            if (cidadeOrigem == null)
                throw new RegraDeNegocioException("Cidade de origem sem latitude ou longitude informadas.");

            if (cidadeDestino == null)
                throw new RegraDeNegocioException("Cidade de destino sem latitude ou longitude informadas.");

            //Remove as cidades dos pontos intermediários, pois elas serão as cidades de origem e destino obrigatoriamente da rota.
            dados.PontosIntermediarios.RemoveAll(x => x.CodCidades == cidadeDestino.CodCidades
                                                      || x.CodCidades == cidadeOrigem.CodCidades);

            // The origin and destination carry city-centre coordinates. The intermediates use
            // LatCliente and LngCliente together with their own address text.
            var dadosTrajeto = new DadosTrajeto
            {
                origin = cidadeOrigem,
                destination = cidadeDestino,
                intermediates = dados.PontosIntermediarios.Select(x => new point(Evvavex.Util.ConversorHelper.Decimal(x.LatCliente),
                                                                                 Evvavex.Util.ConversorHelper.Decimal(x.LngCliente),
                                                                                 x.Descricao)
                { EnderecoWayPoint = x.EnderecoWayPoint }).ToList()
            };

            // Busca o trajeto otimizado no google e corrige ou adiciona os pontos iniciais e finais
            var retornoTrajetoApi = new GerarTrajetoGoogle().Gerar(dadosTrajeto);

            // This must run before the loop below, because it assigns the positions and appends
            // the origin and destination that the loop walks over.
            OtimizaRotaMapa(ref dadosTrajeto, retornoTrajetoApi, cidadeDestino, cidadeOrigem);

            //Retorno da ordenação dos dados do mapa para exibição de forma correta na tabela
            foreach (var intermediario in dadosTrajeto.intermediates)
            {
                // The intermediates are new point objects, so they are matched back by value. The
                // origin and destination find no match because they were removed earlier. If two
                // input points share coordinates and description, every write lands on the first
                // one and the last write wins.
                var pontoIntermerdiario = dados.PontosIntermediarios.Where(x => x.LatCliente == intermediario.location.latLng.latitude
                                                                                && x.LngCliente == intermediario.location.latLng.longitude
                                                                                && x.Descricao == intermediario.Descricao)
                                                                    .FirstOrDefault();

                if (pontoIntermerdiario != null)
                    pontoIntermerdiario.PosicaoOtimizada = intermediario.PosicaoOtimizada;
            }

            //Montando JSON para permitir a navegação através do Google Maps
            dados.MapaWayPoints = MontaMapaWayPoints(retornoTrajetoApi, dadosTrajeto, cidadeDestino, cidadeOrigem);

            // Returns the caller's instance with PontosIntermediarios and MapaWayPoints changed.
            return dados;
        }

        private void OtimizaRotaMapa(ref DadosTrajeto dadosTrajeto, RetornoTrajetoOtimizado retornoTrajetoApi, point cidadeDestino, point cidadeOrigem)
        {
            // Only the first route is read. Its index list gives the original intermediate indexes
            // in visiting order. If the list is empty, nothing is numbered or appended.
            if (retornoTrajetoApi.routes[0].optimizedIntermediateWaypointIndex.Any())
            {
                int posicaoOtimizada = 1;

                //Remontado a lista de intermediários com base na posição que a google retornou ordenado
                foreach (int index in retornoTrajetoApi.routes[0].optimizedIntermediateWaypointIndex)
                {
                    // Example: the indexes [2,0,1] give intermediates[2]=1, intermediates[0]=2 and
                    // intermediates[1]=3.
                    dadosTrajeto.intermediates[index].PosicaoOtimizada = posicaoOtimizada;
                    posicaoOtimizada++;
                }

                //Incluindo a cidade de origem na lista de intermediários
                cidadeOrigem.PosicaoOtimizada = 0;
                dadosTrajeto.intermediates.Add(cidadeOrigem);

                //Incluindo a cidade de destino na lista de intermediários 
                cidadeDestino.PosicaoOtimizada = dadosTrajeto.intermediates.Max(x => x.PosicaoOtimizada) + 1; ;
                dadosTrajeto.intermediates.Add(cidadeDestino);
            }
        }

        private DadosJsonMapaWayPoint MontaMapaWayPoints(RetornoTrajetoOtimizado retornoTrajetoApi, DadosTrajeto dadosTrajeto, point cidadeDestino, point cidadeOrigem)
        {
            // Adiciona a posição otimizada para criar o mapa correto na hora de clicar para navegar pelo google
            DadosJsonMapaWayPoint mapa = null;

            if (retornoTrajetoApi.routes[0].optimizedIntermediateWaypointIndex.Any())
            {
                // This starts at 0, not 1, and overwrites the values set by OtimizaRotaMapa. The
                // input points already copied the 1-based values, so the table keeps 1-based
                // positions while the map order uses 0-based ones. For [2,0,1] the result is
                // intermediates[2]=0, intermediates[0]=1 and intermediates[1]=2.
                int posicaoOtimizada = 0;

                //Remontado a lista de intermediários com base na posição que a google retornou ordenado
                foreach (int index in retornoTrajetoApi.routes[0].optimizedIntermediateWaypointIndex)
                {
                    dadosTrajeto.intermediates[index].PosicaoOtimizada = posicaoOtimizada;
                    posicaoOtimizada++;
                }

                mapa = new DadosJsonMapaWayPoint
                {
                    destino = new LatLng { Lat = cidadeDestino.location.latLng.latitude, Lng = cidadeDestino.location.latLng.longitude },
                    origem = new LatLng { Lat = cidadeOrigem.location.latLng.latitude, Lng = cidadeOrigem.location.latLng.longitude },
                    //retorno o centro do mapa igual da origem
                    latInicial = cidadeOrigem.location.latLng.latitude,
                    lngInicial = cidadeOrigem.location.latLng.longitude,
                    zoom = 8
                };

                //Adicionando os intermediários ordenados pelo otimizado Google
                // Filtra pelo endereço para não repetir a origem e o destino
                foreach (var point in dadosTrajeto.intermediates.Where(x => x.EnderecoWayPoint != cidadeOrigem.EnderecoWayPoint
                                                                            && x.EnderecoWayPoint != cidadeDestino.EnderecoWayPoint)
                                                                .OrderBy(x => x.PosicaoOtimizada).ToList())
                {
                    // Points are excluded by comparing address text. This drops the appended
                    // origin and destination, and it also drops any intermediate whose address
                    // equals the "City, State" text of either one.
                    mapa.waypoints.Add(point.EnderecoWayPoint);
                }
            }
            // Null when Google returned no optimized order, which leaves MapaWayPoints null.
            return mapa;
        }

        /// <summary>
        /// Both lists are created in the constructor, so waypoints can be appended without a null
        /// check.
        /// </summary>
        public class DadosJsonMapaWayPoint
        {
            public DadosJsonMapaWayPoint()
            {
                this.waypoints = new List<string>();
                this.waypointsLatLng = new List<LatLng>();
            }

            public int zoom { get; set; }
            public LatLng origem { get; set; }
            public LatLng destino { get; set; }

            public decimal latInicial { get; set; }
            public decimal lngInicial { get; set; }

            public List<string> waypoints { get; set; }
            public List<LatLng> waypointsLatLng { get; set; }

        }

        /// <summary>
        /// This is separate from the GoogleMaps latLng type used for routing. Both coordinates
        /// start at zero.
        /// </summary>
        public class LatLng
        {
            public LatLng()
            {
                this.Lat = 0.0m;
                this.Lng = 0.0m;
            }

            public decimal Lat { get; set; }
            public decimal Lng { get; set; }

        }
    }
}
