/*
 * Data holders for client-visit images. ClientesVisitasImagens carries a batch of uploaded files
 * for one visit into GravarImagensClientesVisitas. MV_ImagensClientesVisitas is a flat view of one
 * stored image with its file name and caption.
 */
using static Jalritor.Util.UI.ArquivosHelper;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas.ClientesVisitasImagens.Entidades
{
    public class ClientesVisitasImagens
    {
        public int Cod { get; set; }

        public int CodClientesVisitas { get; set; }

        public List<Arquivo> Arquivos { get; set; }//Arquivo é uma classe no Jalritor.Util.UI

        public ClientesVisitasImagens()
        {

        }

    }

    public class MV_ImagensClientesVisitas
    {
        public int Cod { get; set; }

        public int CodClientesVisitas { get; set; }

        public string NomeArquivo { get; set; }

        public string Legenda { get; set; }

        public MV_ImagensClientesVisitas()
        {

        }
    }
}
