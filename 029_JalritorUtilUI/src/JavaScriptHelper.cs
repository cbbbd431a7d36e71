/*
 * Builds JavaScript on the server and hands it to ASP.NET so it runs in the browser, either on a
 * full page render or on an UpdatePanel's partial postback. The ExecutaScript overloads are the
 * common exit point: the focus and Bootstrap modal helpers compose a script string and delegate to
 * them. The other helpers register no script; they rewrite attributes (onclick, onchange, onBlur,
 * data_focus) on server controls so that client functions named in those strings handle the
 * events, and the page must provide those functions. Page-based calls take the page from
 * HttpContext.Current.Handler, so they need a request that a Page is serving.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.Util.UI.Controls;
using Page = System.Web.UI.Page;

namespace Jalritor.Util.UI
{
	/// <summary>
	/// Dinamically executes JavaScript scrips.
	/// </summary>
	public static class JavaScriptHelper
	{
		/// <summary>
		/// Executes the script.
		/// </summary>
		/// <param name="script">The script.</param>
		/// <param name="registerStartup">if set to <c>true</c> [register startup].</param>
		/// <param name="addScriptTags">if set to <c>true</c> [add script tags].</param>
		/// <example>
		/// ExecutaScript("alert('Blah');" + Environment.NewLine + Environment.NewLine + "alert('Blah Again');");
		/// </example>
		public static void ExecutaScript(string script, bool registerStartup = false, bool addScriptTags = true)
		{
			// The key joins a new Guid with a random integer, so each call registers under a fresh
			// key; ScriptManager drops a second registration with the same type and key, so a
			// fresh key lets the same script be emitted several times in one request.
			string uniqueId = Guid.NewGuid().ToString();
			int randomID = new Random().Next();
			string finalID = string.Format("{0}{1}", uniqueId, randomID);

			// p is null when the current handler is not a Page.
			Page p = HttpContext.Current.Handler as Page;
			// RegisterStartupScript emits the script at the end of the form, after the controls
			// exist; RegisterClientScriptBlock emits it near the top of the form. With
			// addScriptTags false the caller must supply its own script tags.
			if (registerStartup)
				ScriptManager.RegisterStartupScript(p, typeof(Page), String.Format("script_{0}", finalID),
				                                    script, addScriptTags);
			else
				ScriptManager.RegisterClientScriptBlock(p, typeof(Page), String.Format("script_{0}", finalID),
				                                        script, addScriptTags);
		}

		/// <summary>
		/// Executes the script.
		/// </summary>
		/// <param name="script">The script.</param>
		/// <param name="updatePanel">The update panel.</param>
		public static void ExecutaScript(string script, Control updatePanel)
		{
			string uniqueId = Guid.NewGuid().ToString();
			int randomID = new Random().Next();
			string finalID = string.Format("{0}{1}", uniqueId, randomID);

			// Registering against a control instead of the page ties the script to that control,
			// so it is sent on a partial postback when the control sits in an UpdatePanel being
			// refreshed. Script tags are always added here.
			ScriptManager.RegisterClientScriptBlock(updatePanel, typeof(Page), String.Format("script_{0}", finalID),
			                                        script, true);
		}

		/// <summary>
		/// Registras the script end request.
		/// </summary>
		/// <param name="chaveScript">The chave script.</param>
		/// <param name="funcoesScript">The funcoes script.</param>
		/// <param name="scriptExecutar">The script executar.</param>
		public static void RegistraScriptEndRequest(string chaveScript, Dictionary<string, string> funcoesScript, string scriptExecutar = "")
		{
			// Keys of funcoesScript are used as JavaScript function names and values as their
			// definitions. Output order: all definitions, then AdicionaLoad, then a ready callback
			// that hooks AdicionaLoad to Sys.Application load and runs scriptExecutar.
			StringBuilder script = new StringBuilder();
			// Values and Keys of one Dictionary enumerate in matching order, so each definition
			// lines up with the handler name subscribed below.
			script.AppendLine(string.Join(Environment.NewLine, funcoesScript.Values));

			script.AppendLine(" function AdicionaLoad() { ");
			script.AppendLine("    try {");
			script.AppendLine("        let prm = Sys.WebForms.PageRequestManager.getInstance();");
			foreach (string key in funcoesScript.Keys)
			{
				// Sys.Application load fires again after every partial postback and reruns
				// AdicionaLoad, so removing before adding keeps one subscription per handler;
				// after three async postbacks a handler still runs once per endRequest, not three
				// times.
				script.AppendLine("        prm.remove_endRequest(" + key + ");");
				script.AppendLine("        prm.add_endRequest(" + key + ");");
			}

			// A failure here, such as Sys not being loaded, is written to the console instead of
			// stopping the rest of the script.
			script.AppendLine("    } catch(erro) {");
			script.AppendLine("        console.log(erro)");
			script.AppendLine("    }");
			script.AppendLine(" }; ");

			script.AppendLine(" $('document').ready(function() { Sys.Application.add_load(AdicionaLoad); ");

			// Whitespace-only or empty scriptExecutar is skipped; otherwise it runs inside the
			// same ready callback, after AdicionaLoad is hooked up.
			if (!string.IsNullOrWhiteSpace(scriptExecutar)) script.AppendLine(scriptExecutar);
			script.AppendLine(" });");

			var pg = HttpContext.Current.Handler as Page;
			// This goes through Page.ClientScript with the caller's key, not a fresh one, so a
			// second call with the same chaveScript in one request is ignored. The block is
			// written on full page renders.
			pg.ClientScript.RegisterClientScriptBlock(typeof(Page), chaveScript, script.ToString(), true);
		}

		/// <summary>
		/// Sets the focus.
		/// </summary>
		/// <param name="Componente">The componente.</param>
		/// <param name="UpdatePanel">The update panel.</param>
		/// <example>
		/// JavaScriptHelper.SetaFocus(this.txtCNPJEmpresa.ClientID, this.upPendencia);
		/// </example>
		public static void SetaFocus(string Componente, UpdatePanel UpdatePanel)
		{
			// Componente is placed between single quotes, so it is expected to be a ClientID with
			// no quotes in it. Only the id is stored under the 'Focus' key; moving the focus is
			// left to client code that reads it.
			string script = " localStorage.setItem('Focus', '" + Componente + "');";
			ExecutaScript(script, UpdatePanel);
		}

		/// <summary>
		/// Sets the focus.
		/// </summary>
		/// <param name="Componente">The componente.</param>
		/// <example>
		/// JavaScriptHelper.SetaFocus(this.txtCNPJEmpresa.ClientID)
		/// </example>
		public static void SetaFocus(string Componente)
		{
			string script = " localStorage.setItem('Focus', '" + Componente + "');";
			// Without an UpdatePanel this uses the page overload with defaults: a client script
			// block with script tags, not a startup script.
			ExecutaScript(script);
		}

		/// <summary>
		/// Disables buttons after clicked.
		/// </summary>
		/// <param name="control">The control.</param>
		public static void DesabilitaBotoes(Control control)
        {
            // Controls are gathered from under control by the fluent chain; only Button and
            // TextBox items are acted on below and any other type is passed over.
            var buttons = new Controls.Controls().getButton().getTextBox().getControls(control);
            string script;

            for (var index = 0; index < buttons.Count; index++)
            {
                if (buttons[index] is Button)
                {
                    Button button = (Button)buttons[index];
                    if (button != null)
                    {    
                        // The default handler ends in return false, which cancels the button's own
                        // submit and leaves the postback to executaOnClick.
                        script = "executaOnClick(this);return false;" + Environment.NewLine;

                        if (button.Attributes["onclick"] != null)
                        {
                            // A button whose existing onclick calls _toggleExpand or _expandAll
                            // keeps it unchanged, because the empty script skips the Add below.
                            // One that calls CarregaValorTxtBase64ParaTxtAuxiliar keeps that call
                            // before executaOnClick. Any other existing onclick is overwritten.
                            if (button.Attributes["onclick"].Contains("_toggleExpand(this, event)") || button.Attributes["onclick"].Contains("_expandAll(event)"))
                                script = string.Empty;
                            else if (button.Attributes["onclick"].Contains("CarregaValorTxtBase64ParaTxtAuxiliar"))
                                script = "CarregaValorTxtBase64ParaTxtAuxiliar(); executaOnClick(this);return false;";
                        }

                        if (!string.IsNullOrEmpty(script)) button.Attributes.Add("onclick", script);
                    }
                }
                else if (buttons[index] is TextBox)
                {
                    TextBox txt = (TextBox)buttons[index];
                    if (txt != null)
                    {
                        // Text boxes that post back get Enter blocked and onchange routed to
                        // executaOnChange; AutoPostBack is turned off afterwards so ASP.NET does
                        // not add its own postback call to onchange.
                        if (txt.AutoPostBack)
                        {
                            txt.Attributes.Add("onkeypress", "if(event.keyCode==13 ) return false;");

                            // The class is read from both CssClass and the raw class attribute,
                            // but the choice below reads CssClass only. CssClass exactly
                            // "datepicker" gives ValidaData, one containing "datepickerMesAno"
                            // gives ValidaMesAno, and "form datepicker" or a class set only in the
                            // attribute gives ValidaDataHoraNew.
                            if (txt.CssClass.Contains("datepicker") || (txt.Attributes["class"] != null ? txt.Attributes["class"] : string.Empty).Contains("datepicker"))
                                if (txt.CssClass.Equals("datepicker"))
                                {
                                    txt.Attributes.Add("onchange", string.Format("ValidaData('{0}');executaOnChange(this);", txt.ClientID));
                                }
                                else if (txt.CssClass.Contains("datepickerMesAno"))
                                {
                                    txt.Attributes.Add("onchange", string.Format("ValidaMesAno('{0}');executaOnChange(this);", txt.ClientID));
                                }
                                else
                                {
                                    txt.Attributes.Add("onchange", string.Format("ValidaDataHoraNew('{0}');executaOnChange(this);", txt.ClientID));
                                }
                            else
                                txt.Attributes.Add("onchange", "executaOnChange(this);");

                            // Set after the attributes, so the control renders only the onchange
                            // built above.
                            txt.AutoPostBack= false;
                        }
                        else if (txt.CssClass.Contains("datepicker") || (txt.Attributes["class"] != null ? txt.Attributes["class"] : string.Empty).Contains("datepicker"))
                        {

                            // Date boxes that do not post back get the same validator choice on
                            // onBlur instead, and the validator's return value is passed back to
                            // the event.
                            if (txt.CssClass.Equals("datepicker"))
                            {
                                txt.Attributes.Add("onBlur", string.Format("return ValidaData('{0}');", txt.ClientID));
                            }
                            else if (txt.CssClass.Contains("datepickerMesAno"))
                            {
                                txt.Attributes.Add("onBlur", string.Format("return ValidaMesAno('{0}');", txt.ClientID));
                            }
                            else
                            {
                                txt.Attributes.Add("onBlur", string.Format("return ValidaDataHoraNew('{0}');", txt.ClientID));
                            }

                        }
                    }
                }
            }
        }

       /// <summary>
       /// Opens the modal bootstrap.
       /// </summary>
       /// <param name="ModalId">The modal id.</param>
       /// <param name="upp">The upp.</param>
        public static void OpenModalBootstrap(string ModalId, UpdatePanel upp)
        {
            // The modal opens with a static backdrop and Escape disabled. The backdrop element is
            // then removed and the padding-right on body and footer is reset to 0px. The script is
            // sent through the UpdatePanel overload, so it runs on that panel's partial postback.
            ExecutaScript("$('#" + ModalId + "').modal({backdrop: 'static', show: true, keyboard: false});" +
                "$('.modal-backdrop').remove();" +
                "$('body').css('padding-right', '0px');" +
                "$('footer').css('padding-right', '0px'); ", upp);
           
        }

        /// <summary>
        /// Opens the modal bootstrap startup.
        /// </summary>
        /// <param name="ModalId">The modal id.</param>
        public static void OpenModalBootstrapStartup(string ModalId)
        {
            // Startup variant for full renders: the script is emitted at the end of the form and
            // does not reset padding.
            ExecutaScript("$('#" + ModalId + "').modal({backdrop: 'static', show: true, keyboard: false});" +
                "$('.modal-backdrop').remove(); ", true);
        }

        /// <summary>
        /// Closes the modal bootstrap.
        /// </summary>
        /// <param name="ModalId">The modal id.</param>
        /// <param name="upp">The upp.</param>
        public static void CloseModalBootstrap(string ModalId, UpdatePanel upp)
        {
            // After hiding, the backdrop, the modal-open class and the padding-right are also
            // cleared from body and footer.
            ExecutaScript("$('#" + ModalId + "').modal('hide');" +
                "$('.modal-backdrop').remove();" +
                "$('body').removeClass('modal-open');" +
                "$('body').css('padding-right', '0px');" +
                "$('footer').removeClass('modal-open');" +
                "$('footer').css('padding-right', '0px');", upp);
        }

        /// <summary>
        /// Closes the modal bootstrap startup.
        /// </summary>
        /// <param name="ModalId">The modal id.</param>
        public static void CloseModalBootstrapStartup(string ModalId)
        {
            // Same cleanup as CloseModalBootstrap, emitted as a startup script instead of through
            // an UpdatePanel.
            ExecutaScript("$('#" + ModalId + "').modal('hide');" +
                "$('.modal-backdrop').remove();" +
                "$('body').removeClass('modal-open');" +
                "$('body').css('padding-right', '0px');" +
                "$('footer').removeClass('modal-open');" +
                "$('footer').css('padding-right', '0px');", true);
        }
        /// <summary>
        /// Closes the modal.
        /// </summary>
        /// <param name="lnbFechar">The LNB fechar.</param>
        public static void CloseModal(LinkButton lnbFechar)
        {
            // No script is registered; the link only gets a tooltip, the close-modal class and its
            // UniqueID (the name used when it posts back) in data-id. Each call appends "
            // close-modal" again.
            lnbFechar.ToolTip = "Fechar";
            lnbFechar.CssClass += " close-modal";
            lnbFechar.Attributes.Add("data-id", lnbFechar.UniqueID);
        }


        /// <summary>
        /// Generation of JS that changes SEE the focus to another component.
        /// </summary>
        /// <param name="Componente">The componente.</param>
        /// <param name="Proximo">The proximo.</param>
        /// <param name="tipoDeCampo">The tipo de campo.</param>
        /// <param name="mostrarTodasCasasDecimais">if set to <c>true</c> [mostrar todas casas decimais].</param>
        public static void JSTabEnter(this object Componente, string Proximo, TipoDeCampo tipoDeCampo = TipoDeCampo.Automatico, bool mostrarTodasCasasDecimais = false)
		{
			// A single target is wrapped in an array so both overloads build the same data_focus
			// value.
			JSTabEnter(Componente, new string[] { Proximo }, tipoDeCampo, mostrarTodasCasasDecimais);
		}

		/// <summary>
		/// Js the tab enter.
		/// </summary>
		/// <param name="Componente">The componente.</param>
		/// <param name="Proximo">The proximo.</param>
		/// <param name="tipoDeCampo">The tipo de campo.</param>
		/// <param name="mostrarTodasCasasDecimais">if set to <c>true</c> [mostrar todas casas decimais].</param>
		public static void JSTabEnter(this object Componente, string[] Proximo, TipoDeCampo tipoDeCampo = TipoDeCampo.Automatico, bool mostrarTodasCasasDecimais = false)
		{
            // decimal_ is 1 only for ApenasNumero (-1), which is not one of the decimal
            // members listed in the switch below.
            int decimal_ = tipoDeCampo == TipoDeCampo.ApenasNumero ? 1 : 0;
            // hour is 1 only for Hora; decimal_ is computed from ApenasNumero as noted above.
            int hour = tipoDeCampo == TipoDeCampo.Hora ? 1 : 0;
            int valor = 0;
            int tipoDeCampo_ = 0;
            int mostrarTodasCasasDecimais_ = 0;
            
            // Only the ten listed kinds set valor to 1 and pass the enum's integer value and the
            // decimal-places flag; for any other kind all three stay 0, so
            // mostrarTodasCasasDecimais has no effect.
            switch (tipoDeCampo)
            {
                case TipoDeCampo.Decimal:
                case TipoDeCampo.DecimalComAltaPrecisaoDeVenda:
                case TipoDeCampo.DecimalComAltaPrecisaoDeCustoMedio:
                case TipoDeCampo.DecimalComAltaPrecisaoDeQuantidade:
                case TipoDeCampo.DecimalComAltaPrecisaoDeMoeda:
                case TipoDeCampo.DecimalComAltaPrecisaoDeCusto:
                case TipoDeCampo.DecimalComAltaPrecisaoDeFrete:
                case TipoDeCampo.Valor2Casas:
                case TipoDeCampo.Valor5Casas:
				case TipoDeCampo.Cambio:
					valor = 1;
                    tipoDeCampo_ = (int)tipoDeCampo;
                    mostrarTodasCasasDecimais_ = mostrarTodasCasasDecimais ? 1 : 0;
					break;
            }

            var otherIds = string.Empty;

			// Targets are joined with '|': {"a","b"} gives "a|b". A leading empty entry leaves
			// otherIds empty, so no separator is added: {"", "b"} gives "b".
			foreach (var p in Proximo)
			{
				if (!string.IsNullOrEmpty(otherIds)) otherIds += "|";
				otherIds += p;
			}

            // The layout is ids-valor-decimal-hour-tipo-mostrar. For targets {"txtB","btnOk"}, a
            // Decimal kind and false, this is "txtB|btnOk-1-0-0-" followed by the enum's integer
            // value and then "-0".
            var data = string.Format("{0}-{1}-{2}-{3}-{4}-{5}", otherIds, valor.ToString(), decimal_.ToString(),
                hour.ToString(), tipoDeCampo_.ToString(), mostrarTodasCasasDecimais_.ToString());

            // The match is on the exact runtime type name, so a subclass of these controls, or any
            // other type, gets no attributes. Only a TextBox also gets data-formatter, and only
            // for the decimal kinds.
            var tipoControle = Componente.GetType().Name;
            switch (tipoControle)
            {
                case "TextBox":
                    var txt = (TextBox)Componente;
					txt.Attributes.Add("data_focus", data);
                    if (valor == 1)txt.Attributes.Add("data-formatter", "numberformatter");
                    break;
                case "Button":
                    var btn = Componente as Button;
                    btn.Attributes.Add("data_focus", data);
                    break;
                case "RadioButtonList":
                    var rbl = Componente as RadioButtonList;
                    rbl.Attributes.Add("data_focus", data);
                    break;
                case "DropDownList":
                    var ddl = Componente as DropDownList;
                    ddl.Attributes.Add("data_focus", data);
                    break;
            }
        }

        /// <summary>
        /// Validate hour in @textBox
        /// </summary>
		/// <param name="componente">The componente.</param>
		public static void JSValidaHora(object componente)
        {
            // The direct cast throws InvalidCastException when componente is not a TextBox.
            // Setting onBlur replaces any onBlur already on the box, including one set by
            // DesabilitaBotoes for date boxes.
            var txt = (TextBox)componente;
            var tag = txt.ClientID;
            // Like the other helpers, this passes the ClientID and not the server ID.
            txt.Attributes.Add("onBlur", "javascript:" + "ValidaHora('" + tag + "')");
        }
    }
}
