using System.ComponentModel;

namespace Jalritor.Util.AppPortal
{
  /// <summary>
  /// Motivo Atualização
  /// </summary>
  public enum MotivoAtualizacao
  {
    // Atualização por demanda
    [Description("Atualização por demanda")]
    AtualizacaoPorDemanda = 0,
    // Versão Anterior com Erro
    [Description("Versão anterior com erro")]
    VersaoAnteriorComErro = 1
  }
}
