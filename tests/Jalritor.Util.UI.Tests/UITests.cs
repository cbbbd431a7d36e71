/*
 * Tests several helpers of the web layer: how an exception's type looks to code that catches the
 * base library's class, and a confirmation modal rendered through an ASP.NET page run on a
 * SimpleWorkerRequest. It also checks CSS classes for grid column visibility, focus attributes on
 * text boxes, clearing controls, and sort direction on a grid and a tree list. Finally it covers
 * e-mail sent to a one-session SMTP server on a loopback port, and a user session restored from
 * its cookie. Tests that run a page or build an HttpContext first set the AppDomain's application
 * paths so the hosting classes work outside a web server.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Web;
using System.Web.Hosting;
using System.Web.UI.WebControls;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util.UI.Mensagens.Notification;
using Jalritor.Util.UI.Usuario;
using Telerik.Web.UI;
using Xunit;
using RadGrid = Jalritor.Util.UI.Controls.RadGrid;

namespace Jalritor.Util.UI.Tests
{
    public class UITests
    {
        [Fact]
        public void RegraDeNegocioException_IsCaughtAsJalritorUtilsBaseWithItsType()
        {
            try
            {
                // The catch clause names the class in Jalritor.Util.MensagemException, so it
                // matches only if the thrown UI exception is that class or derives from it.
                // asWarning returns the object that is thrown, and the catch then reads its type
                // as Warning.
                throw new RegraDeNegocioException("Estoque insuficiente").asWarning();
            }
            catch (Jalritor.Util.MensagemException.RegraDeNegocioException ex)
            {
                Assert.Equal("Estoque insuficiente", ex.Message);
                Assert.Equal(TypeNotificator.Warning, ex.type);
            }
        }

        /// <summary>
        /// The controls are added before base.OnInit so the UpdatePanel exists when OnLoad looks it
        /// up by ID. The ScriptManager that an UpdatePanel needs sits in the same form.
        /// </summary>
        private class PaginaComConfirmacao : System.Web.UI.Page
        {
            protected override void OnInit(EventArgs e)
            {
                var formulario = new System.Web.UI.HtmlControls.HtmlForm { ID = "form1" };
                Controls.Add(formulario);
                formulario.Controls.Add(new System.Web.UI.ScriptManager { ID = "gerenciador" });
                formulario.Controls.Add(new System.Web.UI.UpdatePanel { ID = "painel" });
                base.OnInit(e);
            }

            protected override void OnLoad(EventArgs e)
            {
                base.OnLoad(e);
                // The modal gets two button labels and two CSS classes, which the test later finds
                // in the rendered script.
                new Modal().asModalConfirmacao("Gravar", "Desistir", "btn-primary", "btn-light").mensagem("Pedido", "Gravar o pedido?", (System.Web.UI.UpdatePanel)FindControl("painel"));
            }
        }

        [Fact]
        public void ModalConfirmacao_ShowsTheButtonsItWasGiven()
        {
            // SimpleWorkerRequest's short constructor reads the application's physical and virtual
            // paths from these AppDomain keys. Here the temp folder serves as the physical root
            // and "/" as the virtual one.
            AppDomain.CurrentDomain.SetData(".appPath", Path.GetTempPath());
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            var html = new StringWriter();
            var contexto = new HttpContext(new SimpleWorkerRequest("default.aspx", "", html));
            // Setting HttpContext.Current lets code that reads it during the page run see this
            // request. It is cleared afterwards so no later test inherits it.
            HttpContext.Current = contexto;
            new PaginaComConfirmacao().ProcessRequest(contexto);
            // Flushing pushes the buffered response into the StringWriter before its text is read.
            contexto.Response.Flush();
            HttpContext.Current = null;

            // The expected fragments include the exact run of spaces inside the emitted script, so
            // any change to that template's whitespace breaks these assertions.
            Assert.Contains("label: 'Gravar',          className: 'btn-primary'", html.ToString());
            Assert.Contains("label: 'Desistir',          className: 'btn-light'", html.ToString());
        }

        [Fact]
        public void DefineVisibilidadeColuna_AddsTheCssClassesOfTheVisibility()
        {
            var grid = new RadGrid();
            grid.Columns.Add(new GridBoundColumn());
            grid.Columns.Add(new GridBoundColumn());

            RadGridHelper.DefineVisibilidadeColuna(ref grid, 0, VisibilidadeGridView.OcultaSempre);
            RadGridHelper.DefineVisibilidadeColuna(ref grid, 1, VisibilidadeGridView.VisivelEmDesktops);

            // The leading space shows the classes are appended to an empty CssClass. OcultaSempre
            // is checked on the column's ItemStyle, and VisivelEmDesktops on its HeaderStyle.
            Assert.Equal(" d-none", grid.Columns[0].ItemStyle.CssClass);
            Assert.Equal(" hide-xs hide-sm", grid.Columns[1].HeaderStyle.CssClass);
        }

        [Fact]
        public void JSTabEnter_WritesTheFocusPayloadOfTheFieldKind()
        {
            var hora = new TextBox();
            var valor = new TextBox();

            JavaScriptHelper.JSTabEnter(hora, "txtB", TipoDeCampo.Hora);
            JavaScriptHelper.JSTabEnter(valor, new[] { "txtB", "txtC" }, TipoDeCampo.Valor2Casas, true);

            // The payload is the target IDs, joined by '|' when there are several, followed by
            // five dash-separated fields that come from the field kind and the other arguments.
            Assert.Equal("txtB-0-0-1-0-0", hora.Attributes["data_focus"]);
            Assert.Equal("txtB|txtC-1-0-0-2-1", valor.Attributes["data_focus"]);
            Assert.Equal("numberformatter", valor.Attributes["data-formatter"]);
        }

        [Fact]
        public void Limpar_ClearsTextSelectionAndChecks()
        {
            var texto = new TextBox { Text = "abc" };
            var marcado = new CheckBox { Checked = true };
            var combo = new RadComboBox();
            // The first item is an empty entry with value "0", and Limpar is expected to move the
            // selection back to it. Text boxes, check boxes and combos are all passed in one call.
            combo.Items.Add(new RadComboBoxItem("", "0"));
            combo.Items.Add(new RadComboBoxItem("Soja", "5"));
            combo.SelectedIndex = 1;

            LimparCamposHelper.Limpar(texto, marcado, combo);

            Assert.Equal(string.Empty, texto.Text);
            Assert.False(marcado.Checked);
            Assert.Equal(0, combo.SelectedIndex);
        }

        [Fact]
        public void Limpar_ClearsAComboWhoseFirstItemHoldsOneControl()
        {
            var combo = new RadComboBox();
            combo.Items.Add(new RadComboBoxItem("", "0"));
            combo.Items.Add(new RadComboBoxItem("Soja", "5"));
            // An item that holds a child control must still let the combo reset to index 0.
            combo.Items[0].Controls.Add(new Literal());
            combo.SelectedIndex = 1;

            LimparCamposHelper.Limpar(combo);

            Assert.Equal(0, combo.SelectedIndex);
        }

        private class Grade : RadGrid
        {
            /// <summary>
            /// These subclasses raise the protected sort events directly, each time with None as
            /// the old order and the caller's value as the new one.
            /// </summary>
            public void Ordena(string coluna, GridSortOrder nova) { OnSortCommand(new GridSortCommandEventArgs(coluna, GridSortOrder.None, nova)); }
        }

        private class Arvore : Jalritor.Util.UI.Controls.RadTreeList
        {
            public void Ordena(string coluna, TreeListSortOrder nova) { OnSorting(new TreeListSortEventArgs(coluna, TreeListSortOrder.None, nova)); }
        }

        [Fact]
        public void Sorting_ColumnAThenBThenAAgain_KeepsTheControlsAscendingOrder()
        {
            var grade = new Grade();
            grade.Ordena("Nome", GridSortOrder.Ascending);
            grade.Ordena("Codigo", GridSortOrder.Ascending);
            grade.Ordena("Nome", GridSortOrder.Ascending);

            var arvore = new Arvore();
            arvore.Ordena("Nome", TreeListSortOrder.Ascending);
            arvore.Ordena("Codigo", TreeListSortOrder.Ascending);
            arvore.Ordena("Nome", TreeListSortOrder.Ascending);

            // Asking for ascending on column A, then B, then A again must still end ascending, so
            // going back to an earlier column does not flip its direction.
            Assert.Equal(GridSortOrder.Ascending, grade.OrderByDirection);
            Assert.Equal(TreeListSortOrder.Ascending, arvore.OrderByDirection);
        }

        // An SMTP server of one session on the listener: it offers AUTH and keeps every command the client sends.
        private static Task ServidorSmtp(TcpListener servidor, List<string> comandos)
        {
            // The session runs on a pool thread so the test thread can act as the client in the
            // meantime.
            return Task.Run(() =>
            {
                // Only one client is accepted, and the using blocks close its connection when the
                // loop ends.
                using (var cliente = servidor.AcceptTcpClient())
                using (var leitor = new StreamReader(cliente.GetStream()))
                using (var escritor = new StreamWriter(cliente.GetStream()) { AutoFlush = true, NewLine = "\r\n" })
                {
                    escritor.WriteLine("220 local");
                    string linha;
                    while ((linha = leitor.ReadLine()) != null)
                    {
                        comandos.Add(linha);
                        // This is a multi-line EHLO reply: lines starting "250-" continue it and
                        // the "250 " line ends it. AUTH PLAIN is advertised so that a client set
                        // up to authenticate would send AUTH.
                        if (linha.StartsWith("EHLO")) { escritor.WriteLine("250-local"); escritor.WriteLine("250 AUTH PLAIN"); continue; }
                        if (linha.StartsWith("AUTH")) { escritor.WriteLine("235 ok"); continue; }
                        // After the 354 reply, the message body is read and discarded up to the
                        // lone "." line. The command then falls through to the 250 reply.
                        if (linha == "DATA") { escritor.WriteLine("354 envie"); while (leitor.ReadLine() != ".") { } }
                        escritor.WriteLine(linha == "QUIT" ? "221 fim" : "250 ok");
                        // QUIT gets the 221 reply and ends the loop.
                        if (linha == "QUIT") break;
                    }
                }
            });
        }

        [Fact]
        public void EnviarEmail_SendsToAListEndingWithASeparatorAndASpace()
        {
            // Port 0 lets the system pick a free port, which is read back from LocalEndpoint for
            // the client.
            var servidor = new TcpListener(IPAddress.Loopback, 0);
            servidor.Start();
            var comandos = new List<string>();
            var sessao = ServidorSmtp(servidor, comandos);
            var email = new Email.Email("erp@exemplo.com", "erp", "senha", "127.0.0.1", ((IPEndPoint)servidor.LocalEndpoint).Port, false, null, null);

            // The recipient text ends with "; ", yet exactly one RCPT must be sent, so nothing
            // goes out for the empty piece after the separator.
            email.EnviarEmail("Pedido", new List<DestinatarioEmail> { new DestinatarioEmail("cliente@exemplo.com; ") }, "Cliente", "Seu pedido saiu.", "");
            // The wait is bounded at five seconds and its result is not checked; the assertions
            // read whatever commands were recorded by then.
            sessao.Wait(5000);
            servidor.Stop();

            Assert.Equal(new[] { "RCPT TO:<cliente@exemplo.com>" }, comandos.Where(c => c.StartsWith("RCPT")));
        }

        [Fact]
        public void EnviarEmail_WithoutAuthenticationSendsNoCredentials()
        {
            var servidor = new TcpListener(IPAddress.Loopback, 0);
            servidor.Start();
            var comandos = new List<string>();
            var sessao = ServidorSmtp(servidor, comandos);
            var email = new Email.Email("erp@exemplo.com", "erp", "senha", "127.0.0.1", ((IPEndPoint)servidor.LocalEndpoint).Port, false, null, null);

            email.EnviarEmail("Pedido", new List<DestinatarioEmail> { new DestinatarioEmail("cliente@exemplo.com") }, "Cliente", "Seu pedido saiu.", "");
            sessao.Wait(5000);
            servidor.Stop();

            Assert.Contains("RCPT TO:<cliente@exemplo.com>", comandos);
            // The server advertises AUTH PLAIN, yet with this configuration no AUTH command may
            // appear.
            Assert.DoesNotContain(comandos, c => c.StartsWith("AUTH"));
        }

        public class UsuarioSessao : IEntidade
        {
            /// <summary>
            /// The edited cookie below uses these same short names, c and n, as its keys.
            /// </summary>
            [Description("c")] public int Codigo { get; set; }
            [Description("n")] public string Nome { get; set; }
        }

        private class PedidoComCookie : SimpleWorkerRequest
        {
            private readonly string _cookie;
            public PedidoComCookie(string cookie) : base("default.aspx", "", new StringWriter()) { _cookie = cookie; }
            /// <summary>
            /// HeaderCookie is HttpWorkerRequest's index for the Cookie header, so returning the
            /// given text there makes the request carry that cookie.
            /// </summary>
            public override string GetKnownRequestHeader(int index) { return index == HeaderCookie ? _cookie : base.GetKnownRequestHeader(index); }
        }

        [Fact]
        public void CreateSession_RestoresTheUserFromItsOwnCookieButNotFromAnEditedOne()
        {
            AppDomain.CurrentDomain.SetData(".appPath", Path.GetTempPath());
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            var login = new HttpContext(new PedidoComCookie(null));
            // Creating the session with a user writes a cookie to the login response, and the
            // first response cookie is taken as that cookie.
            new SessionUser<UsuarioSessao>(login).CreateSession(Aplicativo.GestaoPonto, new UsuarioSessao { Codigo = 7, Nome = "Ana & Cia" });
            var cookie = login.Response.Cookies[0];

            // Passing null for the user makes CreateSession rebuild it from the request's cookie.
            // The genuine value gives the user back, while a value written by hand with the same
            // keys gives null.
            var restaurado = new SessionUser<UsuarioSessao>(new HttpContext(new PedidoComCookie(cookie.Name + "=" + cookie.Value))).CreateSession(Aplicativo.GestaoPonto, null);
            var editado = new SessionUser<UsuarioSessao>(new HttpContext(new PedidoComCookie(cookie.Name + "=c=1&n=Admin"))).CreateSession(Aplicativo.GestaoPonto, null);

            Assert.Equal(7, restaurado.Codigo);
            // The & in the name survives the round trip, even though & also separates the keys in
            // the hand-written form.
            Assert.Equal("Ana & Cia", restaurado.Nome);
            Assert.Null(editado);
        }
    }
}
