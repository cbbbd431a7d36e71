/*
 * Request data for the Enviar methods. Cod selects the record, and ValorDocumento is passed only
 * to the order, pre-sale and service-order lookups. MensagemEnviadaComSucesso starts out false.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades
{
  public class MV_MensagemEspecifica
  {
    public int Cod { get; set; }
    public int CodEmpresas { get; set; }
    public byte[] Arquivo { get; set; }
    public byte[] Danfe { get; set; }
    public bool AlterouStatus { get; set; }
    public bool EditandoDocumento { get; set; }
    public int CodStatus { get; set; }
    public int CodConfiguradorEnvioMensagem { get; set; }
    public decimal ValorDocumento { get; set; }
    public bool MensagemEnviadaComSucesso { get; set; } = false;
  }
}
