/*
 * Hosts an ActiveX certificate list control on a Windows Forms surface by deriving from AxHost and
 * forwarding properties, methods and events to the control's COM interface. AxHost calls
 * AttachInterfaces, which stores that interface in ocx. Until then, most members throw
 * InvalidActiveXStateException, while BackColor, ForeColor, Enabled and Font fall back to the
 * values the host keeps. CreateSink reads ocx, so it relies on AttachInterfaces having run first.
 * It registers a multicaster with the control's event connection point. The multicaster turns each
 * native callback into a call on an internal Raise method, which invokes the handlers stored in
 * the private delegate fields.
 */
namespace AxDartCertificate
{
    using DartCertificate;
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.ComponentModel.Design.Serialization;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// An interface to the Dart Certificates Custom Control.
    /// </summary>
    [DesignTimeVisible(true)]
    [ClsidAttribute("{aa804471-0cb9-4ae3-b886-192560624193}")]
    [DefaultEvent("ClickEvent")]
    public partial class AxCertificateList : AxHost
    {
        /// <summary>
        /// COM interface of the hosted control. It stays null until AttachInterfaces succeeds, and
        /// every forwarding member below checks it before use.
        /// </summary>
        private ICertificateList ocx;
        /// <summary>
        /// Event sink built in CreateSink. It receives the control's native event calls and passes
        /// them back to this instance.
        /// </summary>
        private AxCertificateListEventMulticaster eventMulticaster;
        /// <summary>
        /// Connection between the sink and the control's event source. If CreateSink fails, this
        /// stays null, and the exception from Disconnect in DetachSink is absorbed by that method's
        /// catch.
        /// </summary>
        private ConnectionPointCookie cookie;
        /// <summary>
        /// Handler fields for the public events. Each one is null while it has no subscribers,
        /// which is why every Raise method tests for null before invoking.
        /// </summary>
        private System.EventHandler onClickEvent;
        private System.EventHandler onDblClick;
        private System.EventHandler onRightClick;
        private _ICertificateListEvents_KeyDownEventHandler onKeyDownEvent;

        /// <summary>Catches 'Click' events from the underlying ActiveX control.</summary>
        public event System.EventHandler ClickEvent
        {
            // Synchronized on an instance method locks on this instance. Concurrent subscribe and
            // unsubscribe calls are therefore serialized, and no delegate combination overwrites
            // another. The other three events use the same locking.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onClickEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onClickEvent -= value;
            }
        }

        /// <summary>Catches 'DblClick' events from the underlying ActiveX control.</summary>
        public event System.EventHandler DblClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onDblClick += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onDblClick -= value;
            }
        }

        /// <summary>Catches 'RightClick' events from the underlying ActiveX control.</summary>
        public event System.EventHandler RightClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onRightClick += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onRightClick -= value;
            }
        }

        /// <summary>Catches 'KeyDown' events from the underlying ActiveX control.</summary>
        public event _ICertificateListEvents_KeyDownEventHandler KeyDownEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onKeyDownEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onKeyDownEvent -= value;
            }
        }

        /// <summary>Creates a new instance of <see cref='AxDartCertificate.AxCertificateList'/>.</summary>
        public AxCertificateList()
            : 
            base("aa804471-0cb9-4ae3-b886-192560624193")
        {
        }

        /// <summary>Returns the certificates list.</summary>
        [Browsable(false)]
        [DispId(1)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DartCertificate.Certificates Certificates
        {
            get
            {
                // A null ocx means the control has not been created yet or its interface could not
                // be obtained. In that case the getter throws instead of returning a default, and
                // most forwarding members here follow the same guard.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Certificates", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The collection object comes straight from the control. The property is not
                // browsable and is hidden from designer serialization, so it is never written into
                // generated form code.
                return this.ocx.Certificates;
            }
        }

        /// <summary>The type of certificates store to open.</summary>
        [DispId(2)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DartCertificate.StoreLocationConstants StoreLocation
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StoreLocation", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.StoreLocation;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StoreLocation", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is passed to the control unchanged. This wrapper does no validation of
                // the enum value and keeps no local copy.
                this.ocx.StoreLocation = value;
            }
        }

        /// <summary>The name of store to open.</summary>
        [DispId(3)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string StoreName
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StoreName", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.StoreName;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StoreName", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The store name is handed to the control as given. An empty or null string is not
                // checked here.
                this.ocx.StoreName = value;
            }
        }

        /// <summary>The selected item index. (Uses zero-based index)</summary>
        [DispId(6)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SelectedIndex
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SelectedIndex", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SelectedIndex;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SelectedIndex", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // No range check happens here. An index outside the current list is handled
                // entirely by the control.
                this.ocx.SelectedIndex = value;
            }
        }

        /// <summary>Determines the background color used to display text and graphics in a control.</summary>
        [ComAliasName("System.UInt32")]
        [Browsable(true)]
        [DispId(-501)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override Color BackColor
        {
            get
            {
                // Both conditions are needed: the control must exist, and AxHost's PropsValid must
                // confirm its properties can be read. Otherwise the color the host stored in base
                // is returned.
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    // OLE colors are stored as a uint with red in the low byte. For example,
                    // 0x000000FF converts to pure red.
                    return GetColorFromOleColor(this.ocx.BackColor);
                }
                else
                {
                    return base.BackColor;
                }
            }
            set
            {
                // The base value is set first so the host keeps it while ocx is null. Once the
                // control exists, both copies are updated, and the getter then prefers the
                // control's copy.
                base.BackColor = value;
                if ((this.ocx != null))
                {
                    // Color is converted to an OLE color, the reverse of the getter. For example,
                    // Color.FromArgb(0, 0, 255) becomes 0x00FF0000, because blue lands in the
                    // third byte.
                    this.ocx.BackColor = GetOleColorFromColor(value);
                }
            }
        }

        /// <summary>Determines the foreground color used to display text and graphics in a control.</summary>
        [ComAliasName("System.UInt32")]
        [Browsable(true)]
        [DispId(-513)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override Color ForeColor
        {
            get
            {
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    return GetColorFromOleColor(this.ocx.ForeColor);
                }
                else
                {
                    return base.ForeColor;
                }
            }
            set
            {
                base.ForeColor = value;
                if ((this.ocx != null))
                {
                    this.ocx.ForeColor = GetOleColorFromColor(value);
                }
            }
        }

        /// <summary>HWND of the control. Some controls do not have a window associated; in this case, the value of hWnd is zero. Examples of such objects are Label controls and Line controls. The hWnd property is available only at run time.</summary>
        [Browsable(false)]
        [ComAliasName("System.UInt32")]
        [DispId(-515)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual uint hWnd
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("hWnd", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The handle is returned as a 32-bit unsigned value, as the control's interface
                // declares it.
                return this.ocx.hWnd;
            }
        }

        /// <summary>Identifies grid lines used to display gaps between rows and columns.</summary>
        [DispId(7)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool GridLines
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("GridLines", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.GridLines;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("GridLines", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Grid lines, header visibility and hot tracking are plain flags forwarded to the
                // control. This wrapper keeps no state for them.
                this.ocx.GridLines = value;
            }
        }

        /// <summary>Hides/displays the column headers.</summary>
        [DispId(8)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool HideColumnHeaders
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HideColumnHeaders", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HideColumnHeaders;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HideColumnHeaders", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HideColumnHeaders = value;
            }
        }

        /// <summary>Enables/disables mouse highlight on items.</summary>
        [DispId(9)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool HotTracking
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HotTracking", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HotTracking;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HotTracking", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HotTracking = value;
            }
        }

        /// <summary>Filters the certificates list by key usage.</summary>
        [Browsable(false)]
        [DispId(10)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DartCertificate.KeyUsageConstants KeyUsageSelect
        {
            // This property is write-only, so the current filter cannot be read back through this
            // wrapper. Each assignment is handed directly to the control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("KeyUsageSelect", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.KeyUsageSelect = value;
            }
        }

        /// <summary>Returns/sets the background style.</summary>
        [DispId(-520)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DartCertificate.AppearanceConstants Appearance
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Appearance", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Appearance;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Appearance", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Appearance and BorderStyle forward enum values from the control's type library
                // without translation.
                this.ocx.Appearance = value;
            }
        }

        /// <summary>Returns/sets the border style for an object.</summary>
        [DispId(-504)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DartCertificate.BorderStyleConstants BorderStyle
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BorderStyle", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BorderStyle;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BorderStyle", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BorderStyle = value;
            }
        }

        /// <summary>Returns/sets a value that determines whether an object can respond to user-generated events.</summary>
        [Browsable(true)]
        [DispId(-514)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override bool Enabled
        {
            get
            {
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    // Enabled follows the same rule as the colors: the control's value while it
                    // exists and its properties are valid, otherwise the host's value.
                    return this.ocx.Enabled;
                }
                else
                {
                    return base.Enabled;
                }
            }
            set
            {
                // The host is updated even without a control, so the state is kept until ocx is
                // attached.
                base.Enabled = value;
                if ((this.ocx != null))
                {
                    this.ocx.Enabled = value;
                }
            }
        }

        /// <summary>Returns/sets the font used to display text in the control.</summary>
        [ComAliasName("stdole.IFontDisp")]
        [Browsable(true)]
        [DispId(-512)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override Font Font
        {
            get
            {
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    // The control's OLE font is converted into a managed Font on every read.
                    return GetFontFromIFont(this.ocx.Font);
                }
                else
                {
                    return base.Font;
                }
            }
            set
            {
                base.Font = value;
                if ((this.ocx != null))
                {
                    // The managed font is converted to an OLE font object. It is cast to IFontDisp
                    // because that is the type the control's Font property takes.
                    this.ocx.Font = ((stdole.IFontDisp)(GetIFontFromFont(value)));
                }
            }
        }

        /// <summary>Loads the certificates list.</summary>
        public virtual void Refresh()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Refresh", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The control rebuilds its list here, using whatever store settings were assigned
            // beforehand.
            this.ocx.Refresh();
        }

        /// <summary>Find a certificate.</summary>
        /// <param name='name'>The name of the certificate. Can be empty value.</param>
        /// <param name='location'>The location of certificates wich need to be found.</param>
        /// <param name='issuedBy'>The issuer of certificate. Can be empty value</param>
        /// <param name='serialNumber'>The serial number of certificate. Can be empty value.</param>
        /// <param name='value'>Returns a certificate.</param>
        public virtual void Find(string name, DartCertificate.StoreLocationConstants location, string issuedBy, string serialNumber, ref DartCertificate.Certificate value)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Find", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The result comes back through the ref parameter. Whatever the control writes
            // replaces the caller's variable.
            this.ocx.Find(name, location, issuedBy, serialNumber, ref value);
        }

        /// <summary>Loads the certificates list from file.</summary>
        /// <param name='certFileName'>File name.</param>
        public virtual void Load(string certFileName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Load", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The one-argument overload fills a two-slot argument array, with an empty string in
            // the password slot. It then calls the interface's Load by reflection, which ends in
            // the same native call as the two-argument overload.
            object[] paramsArray = new object[2];
            paramsArray[0] = certFileName;
            paramsArray[1] = "";
            MethodInfo load = typeof(ICertificateList).GetMethod("Load");
            // Because this goes through MethodInfo.Invoke, any exception thrown by the control
            // arrives wrapped in TargetInvocationException. The two-argument overload lets such
            // exceptions surface directly.
            load.Invoke(this.ocx, paramsArray);
        }

        /// <summary>Loads the certificates list from file.</summary>
        /// <param name='certFileName'>File name.</param>
        /// <param name='password'>Password.</param>
        public virtual void Load(string certFileName, string password)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Load", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a direct interface call, so errors from the control reach the caller
            // unwrapped.
            this.ocx.Load(certFileName, password);
        }

        /// <summary>Called when the control is ready to create EventSink.</summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster is given this instance as its parent, so every native callback
                // is routed back to this object's Raise methods.
                this.eventMulticaster = new AxCertificateListEventMulticaster(this);
                // This subscribes the sink to the control's connection point for the event
                // interface. Any failure is swallowed, and in that case no events are ever raised
                // and no error is reported.
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(_ICertificateListEvents));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>Called when the control should detach from the EventSink.</summary>
        protected override void DetachSink()
        {
            try
            {
                // Disconnecting stops the control from calling the sink. Exceptions are ignored,
                // including the one raised when no cookie was created.
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>Called to attach to all the interfaces on this ocx.</summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // If GetOcx returns an object that does not implement the interface, the cast
                // throws and the exception is swallowed. ocx then stays null, and later member
                // calls raise InvalidActiveXStateException.
                this.ocx = ((ICertificateList)(this.GetOcx()));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>Raises the Click event.</summary>
        internal void RaiseOnClickEvent(object sender, System.EventArgs e)
        {
            // With no subscribers the delegate is null, so the check prevents a
            // NullReferenceException on an event nobody handles.
            if ((this.onClickEvent != null))
            {
                this.onClickEvent(sender, e);
            }
        }

        /// <summary>Raises the DblClick event.</summary>
        internal void RaiseOnDblClick(object sender, System.EventArgs e)
        {
            if ((this.onDblClick != null))
            {
                this.onDblClick(sender, e);
            }
        }

        /// <summary>Raises the RightClick event.</summary>
        internal void RaiseOnRightClick(object sender, System.EventArgs e)
        {
            if ((this.onRightClick != null))
            {
                this.onRightClick(sender, e);
            }
        }

        /// <summary>Raises the KeyDown event.</summary>
        internal void RaiseOnKeyDownEvent(object sender, _ICertificateListEvents_KeyDownEvent e)
        {
            if ((this.onKeyDownEvent != null))
            {
                // The argument object built by the multicaster is passed to the handlers
                // unchanged.
                this.onKeyDownEvent(sender, e);
            }
        }
    }

    /// <summary>Encapsulates eventhandler's inputparameters.</summary>
    public class _ICertificateListEvents_KeyDownEvent
    {
        /// <summary>
        /// Key code as a 16-bit value, exactly as the control reported it. It is a public mutable
        /// field, so handlers can read and change it.
        /// </summary>
        public short keyCode;

        /// <summary>
        /// Shift-state value from the control, also 16-bit and passed through unchanged.
        /// </summary>
        public short shift;

        /// <summary>Creates a new instance of <see cref='_ICertificateListEvents_KeyDownEvent'/>.</summary>
        public _ICertificateListEvents_KeyDownEvent(short keyCode, short shift)
        {
            this.keyCode = keyCode;
            this.shift = shift;
        }
    }

    /// <summary>Wraps native events for consumers.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxCertificateListEventMulticaster : _ICertificateListEvents
    {
        /// <summary>
        /// The wrapper that owns this sink. Each native callback is forwarded to it.
        /// </summary>
        private AxCertificateList parent;

        /// <summary>Creates a new instance of <see cref='AxDartCertificate.AxCertificateListEventMulticaster'/>.</summary>
        public AxCertificateListEventMulticaster(AxCertificateList parent)
        {
            this.parent = parent;
        }

        /// <summary>Fires Click event to AxCertificateList client.</summary>
        public virtual void Click()
        {
            // Each click creates a fresh, empty EventArgs. The sender passed on is the parent
            // wrapper, so handlers see the AxCertificateList and not this sink.
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnClickEvent(this.parent, e);
        }

        /// <summary>Fires DblClick event to AxCertificateList client.</summary>
        public virtual void DblClick()
        {
            // Same forwarding as Click, sent to the double-click handlers.
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnDblClick(this.parent, e);
        }

        /// <summary>Fires RightClick event to AxCertificateList client.</summary>
        public virtual void RightClick()
        {
            System.EventArgs e = new System.EventArgs();
            // Same forwarding, sent to the right-click handlers.
            this.parent.RaiseOnRightClick(this.parent, e);
        }

        /// <summary>Fires KeyDown event to AxCertificateList client.</summary>
        public virtual void KeyDown(short keyCode, short shift)
        {
            // The two native parameters are packed into one argument object, so handlers receive
            // the key code and shift state together.
            _ICertificateListEvents_KeyDownEvent e = new _ICertificateListEvents_KeyDownEvent(keyCode, shift);
            this.parent.RaiseOnKeyDownEvent(this.parent, e);
        }
    }

    /// <summary>Represents the method that will handle the KeyDown event of an AxCertificateList</summary>
    public delegate void _ICertificateListEvents_KeyDownEventHandler(object sender, _ICertificateListEvents_KeyDownEvent e);
}
