// The completion delegates and event arguments of the asynchronous calls of the Fusiontrak SOAP
// proxy beside this file: the generated part that was not shipped with it. Each Result reads the
// operation's return value.
namespace Jalritor.Integracoes.FusionHomologacao {

    /// <summary>
    /// Delegate for getIntErp completion in this namespace; it matches the Fusion one in shape but
    /// is a separate type, so an instance of one cannot be stored in a variable of the other.
    /// </summary>
    public delegate void getIntErpCompletedEventHandler(object sender, getIntErpCompletedEventArgs e);

    public partial class getIntErpCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        /// <summary>
        /// Reply array of the call; Result reads slot 0 alone, so { "first", "second" } yields
        /// "first".
        /// </summary>
        private object[] results;

        /// <summary>
        /// Internal constructor, so only this assembly can create it; the status values go to
        /// AsyncCompletedEventArgs, which exposes them as Error, Cancelled and UserState.
        /// </summary>
        internal getIntErpCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            // Stores the reference the caller gave, without copying or validating it, so a null or
            // empty array only fails when Result is read.
            this.results = results;
        }

        /// <summary>
        /// No setter, so the reply cannot be swapped by one handler before the next one sees it.
        /// </summary>
        public string Result {
            get {
                // When Error is non-null this throws TargetInvocationException carrying Error as
                // InnerException; otherwise, when Cancelled is true, InvalidOperationException;
                // otherwise it returns.
                this.RaiseExceptionIfNecessary();
                // Cast of slot 0: { "x" } gives "x", { null } gives null, { 7 } throws
                // InvalidCastException, new object[0] throws IndexOutOfRangeException and a null
                // array NullReferenceException.
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Several handlers can be combined with +=; they run in order, all getting the same e.
    /// </summary>
    public delegate void setIntErpCompletedEventHandler(object sender, setIntErpCompletedEventArgs e);

    public partial class setIntErpCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// userState is handed back as e.UserState, letting one handler match each setIntErp
        /// completion to the call it belongs to.
        /// </summary>
        internal setIntErpCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Testing e.Error and e.Cancelled first lets a handler skip both exceptions thrown
                // here.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Any method or lambda taking (object, setIntErpFiliaisCompletedEventArgs) and returning void
    /// fits this type.
    /// </summary>
    public delegate void setIntErpFiliaisCompletedEventHandler(object sender, setIntErpFiliaisCompletedEventArgs e);

    public partial class setIntErpFiliaisCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// Error wins over Cancelled: with an exception and cancelled true, Result throws
        /// TargetInvocationException.
        /// </summary>
        internal setIntErpFiliaisCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // An uncaught throw here inside a handler stops the remaining handlers of the same
                // multicast list from running.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// The args type in the second parameter is what gives a getIntErpFilial handler a typed
    /// Result.
    /// </summary>
    public delegate void getIntErpFilialCompletedEventHandler(object sender, getIntErpFilialCompletedEventArgs e);

    public partial class getIntErpFilialCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        /// <summary>
        /// Private; Result is the only route out for the reply.
        /// </summary>
        private object[] results;

        internal getIntErpFilialCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Runs on each read, so after a failed call every Result access throws again.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Void return: a handler acts on the obtemDesvios reply through side effects.
    /// </summary>
    public delegate void obtemDesviosCompletedEventHandler(object sender, obtemDesviosCompletedEventArgs e);

    public partial class obtemDesviosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// No check on the size of results; it matters only when slot 0 is indexed.
        /// </summary>
        internal obtemDesviosCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // The full obtemDesvios reply arrives as a single string from slot 0.
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Same (object, args) shape as EventHandler&lt;T&gt;, yet a distinct type that neither
    /// converts to nor from it.
    /// </summary>
    public delegate void atualizarEntregaCargaCompletedEventHandler(object sender, atualizarEntregaCargaCompletedEventArgs e);

    public partial class atualizarEntregaCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// cancelled true with no exception makes each later read of Result throw
        /// InvalidOperationException.
        /// </summary>
        internal atualizarEntregaCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Only reached after success; returns whatever string slot 0 holds.
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// A handler can read e.UserState, set from the constructor's userState, to link this
    /// completion to its request.
    /// </summary>
    public delegate void sendMotoristasCompletedEventHandler(object sender, sendMotoristasCompletedEventArgs e);

    public partial class sendMotoristasCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// exception is kept by the base as Error, which a handler can read without the wrapping
        /// Result adds.
        /// </summary>
        internal sendMotoristasCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // null in slot 0 survives the cast and is returned as null.
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void sendEventsCompletedEventHandler(object sender, sendEventsCompletedEventArgs e);

    public partial class sendEventsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        /// <summary>
        /// Not declared readonly, yet only the constructor assigns it in this class.
        /// </summary>
        private object[] results;

        internal sendEventsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Throwing instead of returning a default keeps a failed sendEvents call from
                // looking like a reply.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Through AsyncCompletedEventArgs the args type is an EventArgs, so e can go wherever
    /// EventArgs is accepted.
    /// </summary>
    public delegate void atualizaCargaCompletedEventHandler(object sender, atualizaCargaCompletedEventArgs e);

    public partial class atualizaCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// userState may be null; UserState then reads null.
        /// </summary>
        internal atualizaCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Anything other than a string or null in slot 0 throws InvalidCastException at
                // this cast.
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void atualizaVeiculoCargaCompletedEventHandler(object sender, atualizaVeiculoCargaCompletedEventArgs e);

    public partial class atualizaVeiculoCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal atualizaVeiculoCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            // The caller's array is shared, so writing to its slot 0 afterwards changes what
            // Result returns.
            this.results = results;
        }

        public string Result {
            get {
                // Because this comes before indexing, a failed call shows its own error rather
                // than an index or cast error.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Unrelated to e.Cancelled, which only mirrors the cancelled value given to the constructor.
    /// </summary>
    public delegate void cancelaCargaCompletedEventHandler(object sender, cancelaCargaCompletedEventArgs e);

    public partial class cancelaCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal cancelaCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Cancelled true makes this throw InvalidOperationException; testing e.Cancelled
                // first avoids it.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void listaCargasCompletedEventHandler(object sender, listaCargasCompletedEventArgs e);

    public partial class listaCargasCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal listaCargasCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <summary>
        /// The reply comes as one string whatever it holds; parsing it is left to the handler.
        /// </summary>
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void detalheCargaCompletedEventHandler(object sender, detalheCargaCompletedEventArgs e);

    public partial class detalheCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// Parameter order matches every constructor here: results, exception, cancelled,
        /// userState.
        /// </summary>
        internal detalheCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // The guard precedes the cast; reversed, a failed call could appear as a cast or
                // index error.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void detalheEntregaCompletedEventHandler(object sender, detalheEntregaCompletedEventArgs e);

    public partial class detalheEntregaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal detalheEntregaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // With { "a", "b" } the result is "a"; slot 1 is never read.
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Same name as the delegate in the Fusion namespace but a different type; code using both
    /// needs the namespace to pick one.
    /// </summary>
    public delegate void obtemEventosCompletedEventHandler(object sender, obtemEventosCompletedEventArgs e);

    public partial class obtemEventosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// results is not copied, so the args object keeps that array alive while a handler holds
        /// e.
        /// </summary>
        internal obtemEventosCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // The underlying failure is the InnerException of the TargetInvocationException
                // thrown here, or e.Error itself.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemEventosItensDevolvidosCompletedEventHandler(object sender, obtemEventosItensDevolvidosCompletedEventArgs e);

    public partial class obtemEventosItensDevolvidosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemEventosItensDevolvidosCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // A null reply stays null; it is not turned into an exception.
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void savePontoReferenciaCompletedEventHandler(object sender, savePontoReferenciaCompletedEventArgs e);

    public partial class savePontoReferenciaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// The base constructor runs before the body, so Error, Cancelled and UserState exist
        /// before results is stored.
        /// </summary>
        internal savePontoReferenciaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveEntregaServicoCompletedEventHandler(object sender, saveEntregaServicoCompletedEventArgs e);

    public partial class saveEntregaServicoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal saveEntregaServicoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <summary>
        /// Evaluated on every access with no caching, so each read repeats the guard and the cast.
        /// </summary>
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveNFEntregaCompletedEventHandler(object sender, saveNFEntregaCompletedEventArgs e);

    public partial class saveNFEntregaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal saveNFEntregaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Nothing in the getter catches these exceptions; they go straight to the reader
                // of Result.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveDiasCompensacoesCompletedEventHandler(object sender, saveDiasCompensacoesCompletedEventArgs e);

    public partial class saveDiasCompensacoesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// Internal, so code outside this assembly cannot call this constructor directly.
        /// </summary>
        internal saveDiasCompensacoesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // A boxed 3 in slot 0 is not turned into "3"; the cast throws
                // InvalidCastException.
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveCargaCompletedEventHandler(object sender, saveCargaCompletedEventArgs e);

    public partial class saveCargaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        /// <summary>
        /// Only Result reads it, and only slot 0.
        /// </summary>
        private object[] results;

        internal saveCargaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveCargaEntregasIntCompletedEventHandler(object sender, saveCargaEntregasIntCompletedEventArgs e);

    public partial class saveCargaEntregasIntCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// results and exception are not tied together: when exception is set, Result throws before
        /// ever reading the array.
        /// </summary>
        internal saveCargaEntregasIntCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void sendClientesCompletedEventHandler(object sender, sendClientesCompletedEventArgs e);

    public partial class sendClientesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal sendClientesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Returns results[0] or throws; it never falls back to a default.
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Its own type, separate from the sendClientes delegate despite the identical shape.
    /// </summary>
    public delegate void sendClientesPorRotaCompletedEventHandler(object sender, sendClientesPorRotaCompletedEventArgs e);

    public partial class sendClientesPorRotaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal sendClientesPorRotaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void sendVeiculosCompletedEventHandler(object sender, sendVeiculosCompletedEventArgs e);

    public partial class sendVeiculosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal sendVeiculosCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            // An empty array is accepted; the error only comes when Result indexes slot 0.
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void atualizaSituVeicCompletedEventHandler(object sender, atualizaSituVeicCompletedEventArgs e);

    public partial class atualizaSituVeicCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal atualizaSituVeicCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Checks run as Error, then Cancelled, then the value is read.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void saveCombustivelCompletedEventHandler(object sender, saveCombustivelCompletedEventArgs e);

    public partial class saveCombustivelCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal saveCombustivelCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemTanquesCombustivelCompletedEventHandler(object sender, obtemTanquesCombustivelCompletedEventArgs e);

    public partial class obtemTanquesCombustivelCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemTanquesCombustivelCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <summary>
        /// The whole reply is one string, as for every operation in this namespace.
        /// </summary>
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemDespesasCompletedEventHandler(object sender, obtemDespesasCompletedEventArgs e);

    public partial class obtemDespesasCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemDespesasCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // e.Error holds the original exception; Result hands it back wrapped in
                // TargetInvocationException.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void consultarTodosVeiculosCompletedEventHandler(object sender, consultarTodosVeiculosCompletedEventArgs e);

    public partial class consultarTodosVeiculosCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// UserState is set whatever the outcome, so it remains readable when Result would throw.
        /// </summary>
        internal consultarTodosVeiculosCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Separate from the consultarTodosVeiculos delegate; each completion has its own handler and
    /// args type.
    /// </summary>
    public delegate void consultarVeiculoCompletedEventHandler(object sender, consultarVeiculoCompletedEventArgs e);

    public partial class consultarVeiculoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal consultarVeiculoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void atualizarVeiculoCompletedEventHandler(object sender, atualizarVeiculoCompletedEventArgs e);

    public partial class atualizarVeiculoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal atualizarVeiculoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // A handler that reads only UserState, Error or Cancelled never reaches this
                // guard.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemAbastecimentoVeiculoCompletedEventHandler(object sender, obtemAbastecimentoVeiculoCompletedEventArgs e);

    public partial class obtemAbastecimentoVeiculoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemAbastecimentoVeiculoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    /// <summary>
    /// Distinct from the obtemAbastecimentoVeiculo types even though the bodies are identical.
    /// </summary>
    public delegate void obtemMediaAbastecimentoVeiculoCompletedEventHandler(object sender, obtemMediaAbastecimentoVeiculoCompletedEventArgs e);

    public partial class obtemMediaAbastecimentoVeiculoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemMediaAbastecimentoVeiculoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // The value is typed string; converting it to anything else is up to the handler.
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void atualizaValorAdicionalCompletedEventHandler(object sender, atualizaValorAdicionalCompletedEventArgs e);

    public partial class atualizaValorAdicionalCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        /// <summary>
        /// Same split as the others: the base keeps the status, this class keeps the reply array.
        /// </summary>
        internal atualizaValorAdicionalCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemTrajetoCompletedEventHandler(object sender, obtemTrajetoCompletedEventArgs e);

    public partial class obtemTrajetoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemTrajetoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                // Passes only when Error is null and Cancelled is false.
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtemEntregasNaoAtendidasCompletedEventHandler(object sender, obtemEntregasNaoAtendidasCompletedEventArgs e);

    public partial class obtemEntregasNaoAtendidasCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {

        private object[] results;

        internal obtemEntregasNaoAtendidasCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                // As with every getter in this namespace, yields results[0] as a string once the
                // guard passes.
                return ((string)(this.results[0]));
            }
        }
    }
}
