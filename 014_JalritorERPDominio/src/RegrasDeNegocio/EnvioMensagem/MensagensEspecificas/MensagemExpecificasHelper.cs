/*
 * Fills message templates with record data and builds provider settings. MontaMensagem and
 * RetornaDescricaoDaTag choose a branch by the exact runtime type of the record. MontaMensagem
 * passes the template to a per-type builder, which copies it and swaps each known tag for a
 * formatted field value through TrocarTag. The builders keep no state, so they can be called in
 * any order. MontaConfiguracao turns a provider view model into one settings object that holds
 * both WhatsApp and SMS parameters.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.MVs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using static Jalritor.Integracoes.MensagemInstantanea.Enumerados;
using Jalritor.Integracoes.Mensagens;
using Jalritor.Integracoes.Mensagens.Entidades;
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  using Integracoes = Jalritor.Integracoes;
  using Pedido = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Pedido;
  using PreVenda = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.PreVenda;
  using TipoDeAmbiente = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeAmbiente;
  using TipoDeProvedor = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeProvedor;
  public static class MensagemExpecificasHelper
  {
    /// <summary>
    /// Dispatches on GetType() equality, so only the six concrete entity types match. A subclass of
    /// any of them, or any other EntidadeMensagemEspecifica, falls through to the final else and
    /// raises a bare Exception. A null entidade throws NullReferenceException at the first GetType
    /// call.
    /// </summary>
    public static string MontaMensagem(EntidadeMensagemEspecifica entidade, string configuracaoTexto)
    {
      if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Nota)) return MontaMensagemNota((Entidades.Nota)entidade, configuracaoTexto);
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Romaneio)) return MontaMensagemRomaneio((Romaneio)entidade, configuracaoTexto);
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.PreVenda)) return MontaMensagemPreVenda((PreVenda)entidade, configuracaoTexto);
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Pedido)) return MontaMensagemPedido((Pedido)entidade, configuracaoTexto);
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.OrdemServico)) return MontaMensagemOS((OrdemServico)entidade, configuracaoTexto);
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Visita)) return MontaMensagemVisita((Visita)entidade, configuracaoTexto);
      else throw new Exception();
    }

    /// <summary>
    /// Uses the same exact-type dispatch as MontaMensagem. Each branch resolves valorTag into that
    /// type's tag enumeration through TagsHelper and returns the enum's description. A type that
    /// matches no branch gets string.Empty instead of an exception.
    /// </summary>
    public static string RetornaDescricaoDaTag(EntidadeMensagemEspecifica entidade, string valorTag)
    {
      if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Nota)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsNota>(valorTag));
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Romaneio)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsRomaneio>(valorTag));
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.PreVenda)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsPreVenda>(valorTag));
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Pedido)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsPedido>(valorTag));
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.OrdemServico)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsOrdemServico>(valorTag));
      else if (entidade.GetType() == typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Visita)) return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsVisita>(valorTag));
      else return string.Empty;
    }

    /// <summary>
    /// Extension on the provider view model that fills both the WhatsApp and the SMS settings at
    /// once, whichever provider is in use. Ambiente and Provedor are converted through EnumHelper:
    /// the value from mv is read as an id of TipoAmbienteProvedor or Jalritor.Util.TipoProvedor,
    /// and that id is turned into TipoDeAmbiente or TipoDeProvedor. Each pair of enumerations is
    /// linked only through that id.
    /// </summary>
    public static Provedores.Entidades.ConfiguracoesEnvioMensagem MontaConfiguracao(this MV_ConfiguracaoEnvioMensagemProvedores mv)
    {
      return new Provedores.Entidades.ConfiguracoesEnvioMensagem(0)
      {
        ConfigWhatsapp = new Jalritor.Integracoes.Mensagens.Whatsapp.Entidades.ParametrosWhatsapp()
        {
          AccessToken = mv.AccessToken,
          WhatsAppBusinessAccountId = mv.AccountId,
          WhatsAppBusinessId = mv.WhatsappBusinessId,
          WhatsAppBusinessPhoneNumberId = mv.PhoneNumberId
        },
        ConfigSMS = new Jalritor.Integracoes.MensagemInstantanea.Entidades.Configuracao()
        {
          Ambiente = EnumHelper.RetornaEnum<TipoDeAmbiente>(EnumHelper.RetornaIdDoEnumerado<TipoAmbienteProvedor>(mv.TipoAmbiente)),
          Usuario = mv.Usuario,
          Provedor = EnumHelper.RetornaEnum<TipoDeProvedor>(EnumHelper.RetornaIdDoEnumerado<Jalritor.Util.TipoProvedor>(mv.TipoProvedor)),
          Senha = mv.Senha,
          Token = mv.Token,
          EnviarSMSLongo = mv.HabilitarEnvioSMSLongo
        }
      };
    }


    /// <summary>
    /// Copies the template and replaces the invoice tags. QuantidadeTotalItens is turned into text
    /// before formatting, so a null quantity reaches FormatHelper.Valor as an empty string. The
    /// emission tag gets only a two-digit day, month and year from the dd/MM/yy pattern, with no
    /// time.
    /// </summary>
    public static string MontaMensagemNota(Entidades.Nota nota, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[cli_Descricao]", nota.Cliente);
      TrocarTag(ref txt, "[emp_Descricao]", nota.Empresa);
      TrocarTag(ref txt, "[nat_Descricao]", nota.Natureza);
      TrocarTag(ref txt, "[nt_ValorTotal]", FormatHelper.Valor(nota.ValorTotal, 2, 2));
      TrocarTag(ref txt, "[nt_QuantidadeTotal]", FormatHelper.Valor(nota.QuantidadeTotalItens.ToString(), 2, 2));
      TrocarTag(ref txt, "[nt_Numero]", nota.Numero.ToString());
      TrocarTag(ref txt, "[nt_Placa]", nota.Placa);
      TrocarTag(ref txt, "[nt_DataHoraEmissao]", nota.Emissao.ToString("dd/MM/yy"));
      TrocarTag(ref txt, "[nt_ChaveNFe]", nota.ChaveNFe);
      return txt;
    }

    /// <summary>
    /// Replaces the Romaneio tags. The integer weights are written with plain ToString, while the
    /// two percentages go through FormatHelper.Valor like the other decimal amounts.
    /// </summary>
    public static string MontaMensagemRomaneio(Romaneio romaneio, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[rom_Tipo]", romaneio.Tipo);
      TrocarTag(ref txt, "[emp_Descricao]", romaneio.Empresa);
      TrocarTag(ref txt, "[rom_Numero]", romaneio.Numero.ToString());
      TrocarTag(ref txt, "[rom_Safra]", romaneio.Safra.ToString());
      // An unset DateTime, which equals MinValue because the field is not nullable, becomes empty
      // text instead of a year-one date. Entry and exit both use the dd/MM/yy HH:mm pattern, which
      // is a two-digit day, month and year followed by 24-hour time.
      TrocarTag(ref txt, "[rom_DataHoraEntrada]", romaneio.DataEntrada == DateTime.MinValue ? string.Empty : romaneio.DataEntrada.ToString("dd/MM/yy HH:mm"));
      TrocarTag(ref txt, "[rom_DataHoraSaida]", romaneio.DataSaida == DateTime.MinValue ? string.Empty : romaneio.DataSaida.ToString("dd/MM/yy HH:mm"));
      TrocarTag(ref txt, "[rom_Placa]", romaneio.Placa);
      TrocarTag(ref txt, "[rom_PlacaAdicional1]", romaneio.PlacaAdicional1);
      TrocarTag(ref txt, "[rom_PlacaAdicional2]", romaneio.PlacaAdicional2);
      TrocarTag(ref txt, "[cli_Descricao]", romaneio.Cliente);
      TrocarTag(ref txt, "[rom_NFP]", romaneio.NFP);
      TrocarTag(ref txt, "[prod_Descricao]", romaneio.Produto);
      TrocarTag(ref txt, "[rom_PercentualUmidade]", FormatHelper.Valor(romaneio.PercentualUmidade, 2, 2));
      TrocarTag(ref txt, "[rom_UmidadeKG]", romaneio.PesoUmidade.ToString());
      TrocarTag(ref txt, "[rom_PercentualImpureza]", FormatHelper.Valor(romaneio.PercentualImpureza, 2, 2));
      TrocarTag(ref txt, "[rom_ImpurezaKG]", romaneio.PesoImpureza.ToString());
      TrocarTag(ref txt, "[rom_PesoCheio]", romaneio.PesoCheio.ToString());
      TrocarTag(ref txt, "[rom_PesoVazio]", romaneio.PesoVazio.ToString());
      TrocarTag(ref txt, "[rom_PesoBruto]", romaneio.PesoBruto.ToString());
      TrocarTag(ref txt, "[rom_PesoLiquido]", romaneio.PesoLiquido.ToString());
      return txt;
    }

    /// <summary>
    /// Every tag here starts with pv_, so a template that uses another builder's tags, such as
    /// ped_, keeps them as typed. Several values pass through ConversorHelper.String, and the date
    /// goes through FormatHelper.Data instead of ToString.
    /// </summary>
    public static string MontaMensagemPreVenda(PreVenda preVenda, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[pv_Empresa]", preVenda.Empresa);
      TrocarTag(ref txt, "[pv_Numero]", Evvavex.Util.ConversorHelper.String(preVenda.Numero));
      TrocarTag(ref txt, "[pv_NumeroOrigem]", Evvavex.Util.ConversorHelper.String(preVenda.NumeroOrigem));
      TrocarTag(ref txt, "[pv_cli_Descricao]", preVenda.Cliente);
      TrocarTag(ref txt, "[pv_cli_ConsumidorFinal]", Evvavex.Util.ConversorHelper.String(preVenda.ConsumidorFinal));
      TrocarTag(ref txt, "[pv_cli_NomeFantasia]", Evvavex.Util.ConversorHelper.String(preVenda.NomeFantasiaCliente));
      TrocarTag(ref txt, "[pv_Data]", Evvavex.Util.FormatHelper.Data(preVenda.Data));
      TrocarTag(ref txt, "[pv_fn_Descricao]", Evvavex.Util.ConversorHelper.String(preVenda.Vendedor));
      TrocarTag(ref txt, "[pv_ValorTotal]", FormatHelper.Valor(preVenda.ValorTotal, 2, 2));
      return txt;
    }

    /// <summary>
    /// DataEntrega is nullable and is passed to FormatHelper.Data as it is, while Data is always
    /// set. Cliente and Vendedor go in unconverted.
    /// </summary>
    public static string MontaMensagemPedido(Pedido pedido, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[ped_Empresa]", pedido.Empresa);
      TrocarTag(ref txt, "[ped_Numero]", Evvavex.Util.ConversorHelper.String(pedido.Numero));
      TrocarTag(ref txt, "[ped_NumeroOrigem]", Evvavex.Util.ConversorHelper.String(pedido.NumeroOrigem));
      TrocarTag(ref txt, "[ped_cli_Descricao]", pedido.Cliente);
      TrocarTag(ref txt, "[ped_cli_NomeFantasia]", Evvavex.Util.ConversorHelper.String(pedido.NomeFantasiaCliente));
      TrocarTag(ref txt, "[ped_Data]", Evvavex.Util.FormatHelper.Data(pedido.Data));
      TrocarTag(ref txt, "[ped_DataEntrega]", Evvavex.Util.FormatHelper.Data(pedido.DataEntrega));
      TrocarTag(ref txt, "[ped_fn_Descricao]", pedido.Vendedor);
      TrocarTag(ref txt, "[ped_ValorTotal]", FormatHelper.Valor(pedido.ValorTotal, 2, 2));
      return txt;
    }

    /// <summary>
    /// The employee fills [os_fn_Descricao], the same tag MontaMensagemOS uses for the seller, so
    /// visit templates must use that os_ tag name. DataVisita is nullable and is passed to
    /// FormatHelper.Data as it is.
    /// </summary>
    public static string MontaMensagemVisita(Visita visita, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[vs_cli_Descricao]", visita.Cliente);
      TrocarTag(ref txt, "[vs_DataAgendamento]", Evvavex.Util.FormatHelper.Data(visita.DataAgendamento));
      TrocarTag(ref txt, "[vs_DataVisita]", Evvavex.Util.FormatHelper.Data(visita.DataVisita));
      TrocarTag(ref txt, "[os_fn_Descricao]", visita.Funcionario);
      TrocarTag(ref txt, "[vs_Objetivo]", visita.Objetivo);
      return txt;
    }

    /// <summary>
    /// A null ValorTotal becomes 0 through GetValueOrDefault before formatting, so the value tag
    /// always receives a formatted number. Numero and NumeroControle are already strings and go in
    /// unchanged.
    /// </summary>
    public static string MontaMensagemOS(OrdemServico os, string configuracaoTexto)
    {
      string txt = configuracaoTexto;
      TrocarTag(ref txt, "[os_Empresa]", os.Empresa);
      TrocarTag(ref txt, "[os_Numero]", os.Numero);
      TrocarTag(ref txt, "[os_NumeroControle]", os.NumeroControle);
      TrocarTag(ref txt, "[os_cli_Descricao]", os.Cliente);
      TrocarTag(ref txt, "[os_DataAbertura]", Evvavex.Util.FormatHelper.Data(os.DataAbertura));
      TrocarTag(ref txt, "[os_DataPrevisao]", Evvavex.Util.FormatHelper.Data(os.DataPrevisao));
      TrocarTag(ref txt, "[os_fn_Descricao]", os.Vendedor);
      TrocarTag(ref txt, "[os_ValorTotal]", FormatHelper.Valor(os.ValorTotal.GetValueOrDefault(), 2, 2));
      TrocarTag(ref txt, "[os_Veiculo]", os.Veiculo);
      TrocarTag(ref txt, "[os_Objeto]", os.Objeto);
      return txt;
    }

    /// <summary>
    /// string.Replace swaps every case-sensitive occurrence and removes the tag when valor is null,
    /// so a missing field leaves nothing behind. Each call works on the text produced by the
    /// previous one, so a value that itself contains a later tag's text gets replaced too. A null
    /// template throws on the first call.
    /// </summary>
    private static void TrocarTag(ref string texto, string tag, string valor)
    {
      texto = texto.Replace(tag, valor);
    }
  }
}
