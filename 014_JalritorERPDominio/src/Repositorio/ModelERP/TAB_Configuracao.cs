/*
 * Mail settings row, optionally tied to a company and a user. It holds an SMTP server, account and
 * authentication flag for the default sender and for each purpose: purchase orders, pre-sales,
 * service orders, mail merge, boletos, automatic routines and CRM.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Configuracao
	{
		public int Cod { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodUsuarios { get; set; }

		/// <summary>
		/// These four addresses have no Usuario, Senha or SMTP set of their own; the first full
		/// sender group starts at Email.
		/// </summary>
		public string EmailPadrao { get; set; }
		public string EmailMensagem { get; set; }
		public string EmailConfirmacaoLeitura { get; set; }
		public string EmailOrdemServicoCopia { get; set; }
		public string Email { get; set; }
		public string Usuario { get; set; }
		public string Senha { get; set; }
		public string SMTP { get; set; }
		/// <summary>
		/// Each per-purpose group repeats the same five fields with the purpose as a suffix; for
		/// example, SMTPBoletos and UsuarioBoletos belong to the boletos sender.
		/// </summary>
		public bool ServidorRequerAutenticacao { get; set; }
		public string EmailOrdemCompra { get; set; }
		public string UsuarioOrdemCompra { get; set; }
		public string SenhaOrdemCompra { get; set; }
		public string SMTPOrdemCompra { get; set; }
		public bool ServidorRequerAutenticacaoOrdemCompra { get; set; }
		public string EmailPreVenda { get; set; }
		public string UsuarioPreVenda { get; set; }
		public string SenhaPreVenda { get; set; }
		public string SMTPPreVenda { get; set; }
		public bool ServidorRequerAutenticacaoPreVenda { get; set; }
		public string EmailOrdemServico { get; set; }
		public string UsuarioOrdemServico { get; set; }
		public string SenhaOrdemServico { get; set; }
		public string SMTPOrdemServico { get; set; }
		public bool ServidorRequerAutenticacaoOrdemServico { get; set; }
		public string EmailMalaDireta { get; set; }
		public string UsuarioMalaDireta { get; set; }
		public string SenhaMalaDireta { get; set; }
		public string SMTPMalaDireta { get; set; }
		public bool ServidorRequerAutenticacaoMalaDireta { get; set; }
		public string EmailBoletos { get; set; }
		public string UsuarioBoletos { get; set; }
		public string SenhaBoletos { get; set; }
		public string SMTPBoletos { get; set; }
		public bool ServidorRequerAutenticacaoBoletos { get; set; }
		public string EmailRotinasAutomaticas { get; set; }
		public string UsuarioRotinasAutomaticas { get; set; }
		public string SenhaRotinasAutomaticas { get; set; }
		public string SMTPRotinasAutomaticas { get; set; }
		/// <summary>
		/// Only the automatic-routines and CRM groups use bool? for the authentication flag, so for
		/// these two, null is possible besides true and false.
		/// </summary>
		public bool? ServidorRequerAutenticacaoRotinasAutomaticas { get; set; }
		public string EmailCRM { get; set; }
		public string UsuarioCRM { get; set; }
		public string SenhaCRM { get; set; }
		public string SMTPCRM { get; set; }
		public bool? ServidorRequerAutenticacaoCRM { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
