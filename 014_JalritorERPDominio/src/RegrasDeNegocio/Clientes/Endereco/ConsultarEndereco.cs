using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Endereco.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Endereco
{
    /// <summary>
    /// Addresses of the customers and their coordinates.
    /// </summary>
    public class ConsultarEndereco
    {
        private DataBaseEntities _db;

        public ConsultarEndereco(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The customer's own address (street, number, district and city) with the coordinates
        /// stored on the customer; an unknown customer gives an empty address.
        /// </summary>
        public MV_Endereco ConsultarEnderecoPadraoClienteCoordernadas(int codClientes)
        {
            return (from cli in _db.TAB_Clientes
                    from cid in _db.TAB_Cidades.Where(x => x.Cod == cli.CodCidades).DefaultIfEmpty()
                    where cli.Cod == codClientes
                    select new MV_Endereco
                    {
                        Rua = cli.Endereco,
                        Numero = cli.EnderecoNumero,
                        Bairro = cli.Bairro,
                        Cidade = cid != null ? cid.Descricao : null,
                        Estado = cid != null ? cid.Estado : null,
                        CodCidadeIBGE = cid != null ? cid.CodCidadeIBGE ?? 0 : 0,
                        Latitude = cli.Latitude,
                        Longitude = cli.Longitude
                    }).FirstOrDefault() ?? new MV_Endereco();
        }

        /// <summary>
        /// Finds the address on the map through the geocoding service: the full address first and,
        /// when it is not found, its city.
        /// </summary>
        public MV_Coordenadas GeraCoordenadasEndereco(MV_Endereco endereco)
        {
            decimal? lat = null, lng = null;
            string logradouro = string.Join(", ", new[] { endereco.Rua, endereco.Numero }.Where(x => !string.IsNullOrWhiteSpace(x)));
            if (!string.IsNullOrWhiteSpace(endereco.Bairro))
                logradouro += (logradouro.Length > 0 ? " - " : string.Empty) + endereco.Bairro;

            try
            {
                // The service is asked for "<street, number - district>, <city> - <state>, Brasil".
                string local = logradouro.Length > 0 ? logradouro + ", " + endereco.Cidade : endereco.Cidade;
                GoogleHelper.Geolocalizacao(endereco.CodCidadeIBGE, local, endereco.Estado, ref lat, ref lng);
            }
            catch (Exception)
            {
                try
                {
                    GoogleHelper.Geolocalizacao(endereco.CodCidadeIBGE, endereco.Cidade, endereco.Estado, ref lat, ref lng);
                }
                catch (Exception e)
                {
                    throw new RegraDeNegocioException("Não foi possível localizar o endereço no mapa: " + e.Message);
                }
            }

            return new MV_Coordenadas { Latitude = lat.GetValueOrDefault(), Longitude = lng.GetValueOrDefault() };
        }
    }
}
