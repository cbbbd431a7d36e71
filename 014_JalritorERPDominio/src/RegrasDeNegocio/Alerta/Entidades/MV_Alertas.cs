/*
 * Plain data holder for an alert row: an int key, a nullable int and seven string properties, with
 * no behaviour of its own.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Alerta.Entidades
{

    public class MV_Alertas
    {
        public int CodAlertas { get; set; }
        public int? CodAlertasTipos { get; set; }
        public string Tipo { get; set; }
        public string Criterios { get; set; }
        public string Valor { get; set; }
        public string Destinatarios { get; set; }
        public string Chave { get; set; }
        public string Condicao { get; set; }
        public string Descricao { get; set; }
    }

}
