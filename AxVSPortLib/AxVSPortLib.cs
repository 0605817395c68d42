/*
 * Hosts a COM serial-port control inside Windows Forms by deriving from AxHost and exposing its
 * interface as ordinary managed properties, methods and events. Each property and method forwards
 * straight to the interface pointer held in ocx. AttachInterfaces fills that pointer from GetOcx,
 * and until it does, each call throws InvalidActiveXStateException. CreateSink connects a sink
 * object to the control's _IVSPortAxEvents connection point, and DetachSink disconnects it. Events
 * keep their subscribers in private delegate fields, and internal RaiseOn methods invoke those
 * delegates when another type in the assembly calls them, passing the small argument classes at
 * the end of the file.
 */
using AxHost = System.Windows.Forms.AxHost;

namespace AxVSPortLib
{
    /// <summary>
    /// The CLSID in ClsidAttribute must match the string passed to the base constructor, because
    /// AxHost uses it to create the COM object. DefaultEvent makes OnRxChar the event the designer
    /// picks by default, and DesignTimeVisible lets the control appear on the designer surface.
    /// </summary>
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    [System.ComponentModel.DefaultEvent("OnRxChar")]
    [AxHost.ClsidAttribute("{e0947e75-cda3-445f-a577-14a3d40efcab}")]
    public class AxVSPortAx : AxHost
    {
        /// <summary>
        /// Typed COM interface of the hosted control. It is null until AttachInterfaces succeeds,
        /// and each property and method below checks it before forwarding, so a failed attach turns
        /// every call into InvalidActiveXStateException rather than a NullReferenceException.
        /// </summary>
        private global::VSPortLib.IVSPortAx ocx;

        /// <summary>
        /// Sink object handed to the connection point in CreateSink; it is built with a reference
        /// back to this host.
        /// </summary>
        private AxVSPortAxEventMulticaster eventMulticaster;

        /// <summary>
        /// Live event connection between the COM control and eventMulticaster. It stays null if
        /// CreateSink fails, and DetachSink relies on its catch block to cope with that case.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Passes the same CLSID as the class attribute so AxHost can instantiate the COM class;
        /// nothing else is set up here, because ocx and the sink are filled in later through the
        /// AxHost overrides.
        /// </summary>
        public AxVSPortAx() : 
                base("e0947e75-cda3-445f-a577-14a3d40efcab")
        {
        }

        /// <summary>
        /// Hidden keeps the Windows Forms designer from writing this value into generated
        /// initialisation code, which matters because reading it needs a live control. DispId
        /// repeats the COM dispatch id of the member; it is get-only, so open state changes only
        /// through the control itself.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual bool IsOpened
        {
            get
            {
                // Guard that turns a missing interface into InvalidActiveXStateException, naming
                // the member and marking it as a property read so the message points at the exact
                // access that failed.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("IsOpened", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.IsOpened;
            }
        }

        /// <summary>
        /// Read-only count reported by the control and returned unchanged; nothing here caches it,
        /// so two reads can differ if data arrives in between.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual int InCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("InCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.InCount;
            }
        }

        /// <summary>
        /// Read-only integer passed through from the control. This wrapper does not interpret it.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual int HandleControl
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HandleControl", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HandleControl;
            }
        }

        /// <summary>
        /// The only boolean property here with a setter. Both accessors share the same null guard,
        /// with the kind argument telling PropertyGet from PropertySet.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual bool DeleteOnExit
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeleteOnExit", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeleteOnExit;
            }
            set
            {
                if ((this.ocx == null))
                {
                    // The setter reports PropertySet so a failed write is told apart from a failed
                    // read in the exception.
                    throw new AxHost.InvalidActiveXStateException("DeleteOnExit", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeleteOnExit = value;
            }
        }

        /// <summary>
        /// Number the control reports for use with EnumVirtualPort, which takes an index; the valid
        /// index range is decided by the control, not checked here.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual int CountVirtualPort
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CountVirtualPort", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CountVirtualPort;
            }
        }

        /// <summary>
        /// Read-only flag from the control, returned as is. CreatePort and Attach, further down,
        /// are the calls here that take a port name.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual bool IsCreated
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("IsCreated", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.IsCreated;
            }
        }

        /// <summary>
        /// Read/write integer passed through without range checks. SetLineControl also takes a
        /// parity value, so the same setting can reach the control by either path.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual int Parity
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Parity", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Parity;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Parity", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Parity = value;
            }
        }

        /// <summary>
        /// Read/write integer forwarded unchanged; no range is enforced by the wrapper, so invalid
        /// values are left for the control to accept or reject.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual int StopBits
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StopBits", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.StopBits;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("StopBits", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.StopBits = value;
            }
        }

        /// <summary>
        /// Corresponds to the wordLength parameter of SetLineControl and the wordLength field of
        /// the line-control event arguments.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual int Databits
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Databits", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Databits;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Databits", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Databits = value;
            }
        }

        /// <summary>
        /// Read/write integer forwarded without validation. A value of 0 or a negative number is
        /// passed to the control exactly as given.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        public virtual int Baudrate
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Baudrate", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Baudrate;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Baudrate", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Baudrate = value;
            }
        }

        /// <summary>
        /// Exposed as int here, while SetHandflow takes the same kind of setting as uint. Moving a
        /// value between them needs a cast, and a negative int becomes a large uint (for example -1
        /// becomes 4294967295).
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual int ControlHandShake
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ControlHandShake", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ControlHandShake;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ControlHandShake", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ControlHandShake = value;
            }
        }

        /// <summary>
        /// Like ControlHandShake, an int here but a uint parameter of SetHandflow, so the same cast
        /// rule applies when passing it on.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual int FlowReplace
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FlowReplace", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FlowReplace;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FlowReplace", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FlowReplace = value;
            }
        }

        /// <summary>
        /// Read-only string returned straight from the control; it may be null or empty, and the
        /// wrapper passes that through.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public virtual string PortOpenAppPath
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PortOpenAppPath", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PortOpenAppPath;
            }
        }

        /// <summary>
        /// Count of access-mask entries as the control reports it. The pos arguments of
        /// InsertAccessMask, GetAccessMask and DeleteAccessMask are not checked against it here.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(41)]
        public virtual int AccessMaskCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AccessMaskCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AccessMaskCount;
            }
        }

        /// <summary>
        /// Read-only: this wrapper offers no setter for Rts, whereas DSR, CTS, RING and DCD each
        /// have a Set method below.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        public virtual bool Rts
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Rts", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Rts;
            }
        }

        /// <summary>
        /// Read-only like Rts; SetWiring takes a dtr argument, but that is an int and nothing here
        /// links the two.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        public virtual bool Dtr
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Dtr", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Dtr;
            }
        }

        /// <summary>
        /// Integer identifier returned unchanged from the control, alongside PortOpenAppPath.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        public virtual int PortOpenAppId
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PortOpenAppId", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PortOpenAppId;
            }
        }

        /// <summary>
        /// Methods carry no DispId attribute; they call the typed interface directly. The bool
        /// result is the control's own success flag, passed back unchanged, and the guard reports
        /// MethodInvoke.
        /// </summary>
        public virtual bool SetLineControl(int stopBits, int parity, int wordLength)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetLineControl", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetLineControl(stopBits, parity, wordLength);
        }

        /// <summary>
        /// Takes the handshake and replace settings as uint, unlike the int ControlHandShake and
        /// FlowReplace properties, so callers reusing those property values must cast them.
        /// </summary>
        public virtual bool SetHandflow(uint controlHandShake, uint flowReplace, int xOnLimit, int xOffLimit)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetHandflow", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetHandflow(controlHandShake, flowReplace, xOnLimit, xOffLimit);
        }

        /// <summary>
        /// Each character is an sbyte, so byte values above 127 must be cast unchecked: 200 becomes
        /// -56 and 255 becomes -1. The six values are forwarded in the same order they are
        /// declared.
        /// </summary>
        public virtual bool SetChars(sbyte eofChar, sbyte errorChar, sbyte breakChar, sbyte eventChar, sbyte xOnChar, sbyte xOffChar)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetChars", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetChars(eofChar, errorChar, breakChar, eventChar, xOnChar, xOffChar);
        }

        /// <summary>
        /// Adds a mask entry with an allow/deny flag; success is whatever the control returns.
        /// After a true result AccessMaskCount would be expected to grow by one, but the wrapper
        /// does not check it.
        /// </summary>
        public virtual bool AppendAccessMask(string mask, bool access)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AppendAccessMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AppendAccessMask(mask, access);
        }

        /// <summary>
        /// Like AppendAccessMask but with an explicit position; pos is forwarded without any bounds
        /// check.
        /// </summary>
        public virtual bool InsertAccessMask(string mask, bool access, int pos)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertAccessMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertAccessMask(mask, access, pos);
        }

        /// <summary>
        /// The out parameters are assigned only by the forwarded call. When ocx is null the method
        /// throws first, so callers never see them set in that case.
        /// </summary>
        public virtual bool GetAccessMask(int pos, out string mask, out bool access)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetAccessMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAccessMask(pos, out mask, out access);
        }

        /// <summary>
        /// Removes the entry at pos; out-of-range positions are left to the control, whose bool
        /// result reports the outcome.
        /// </summary>
        public virtual bool DeleteAccessMask(int pos)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("DeleteAccessMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DeleteAccessMask(pos);
        }

        /// <summary>
        /// Removes all mask entries in one call; the result is the control's success flag.
        /// </summary>
        public virtual bool ClearAccessMask()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearAccessMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearAccessMask();
        }

        /// <summary>
        /// Asks the control to create a port with the given name; null or duplicate names are
        /// passed through, and the control's bool decides success.
        /// </summary>
        public virtual bool CreatePort(string portName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CreatePort", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CreatePort(portName);
        }

        /// <summary>
        /// Forwarded without arguments; the bool result comes from the control.
        /// </summary>
        public virtual bool Delete()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Delete", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Delete();
        }

        /// <summary>
        /// The buffer is a by-reference byte together with a count, so the caller supplies the
        /// starting byte and the length. The int returned is the control's value, unchanged.
        /// </summary>
        public virtual int Write(ref byte buffer, int count)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Write", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Write(ref buffer, count);
        }

        /// <summary>
        /// count is ref, so it goes in with the caller's value and may come back changed by the
        /// control. buffer is out and is assigned only by the forwarded call.
        /// </summary>
        public virtual int Read(out byte buffer, ref int count)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Read", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Read(out buffer, ref count);
        }

        /// <summary>
        /// Signal setters follow one pattern: a bool goes in and the control's bool result comes
        /// back unchanged.
        /// </summary>
        public virtual bool SetDSR(bool dsr)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetDSR", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetDSR(dsr);
        }

        public virtual bool SetCTS(bool cts)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetCTS", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetCTS(cts);
        }

        /// <summary>
        /// No arguments; the outcome is only the returned bool.
        /// </summary>
        public virtual bool PurgeQueue()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PurgeQueue", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PurgeQueue();
        }

        /// <summary>
        /// Forwarded without arguments; success is decided by the control.
        /// </summary>
        public virtual bool ResetBus()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ResetBus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ResetBus();
        }

        /// <summary>
        /// Takes a port name like CreatePort; the string is not validated here.
        /// </summary>
        public virtual bool Attach(string portName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Attach", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Attach(portName);
        }

        /// <summary>
        /// Same pattern as SetDSR and SetCTS for another line signal.
        /// </summary>
        public virtual bool SetRING(bool ring)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetRING", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetRING(ring);
        }

        /// <summary>
        /// Same bool-in, bool-out forwarding as the other Set methods for line signals.
        /// </summary>
        public virtual bool SetDCD(bool dcd)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetDCD", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetDCD(dcd);
        }

        /// <summary>
        /// The five parameters appear in the same order as the fields of the timeouts event
        /// arguments, which makes it easy to copy values between them.
        /// </summary>
        public virtual bool SetTimeouts(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetTimeouts", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetTimeouts(readIntervalTimeout, readTotalTimeoutMultiplier, readTotalTimeoutConstant, writeTotalTimeoutMultiplier, writeTotalTimeoutConstant);
        }

        /// <summary>
        /// Forwards a single flag to the control and returns its success result.
        /// </summary>
        public virtual bool SetStrictBaudrate(bool strictBaudrate)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetStrictBaudrate", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetStrictBaudrate(strictBaudrate);
        }

        public virtual bool SetBreak(bool @break)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetBreak", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetBreak(@break);
        }

        /// <summary>
        /// Four integer settings forwarded in declaration order; their meanings are decided by the
        /// control.
        /// </summary>
        public virtual bool SetWiring(int dtr, int rts, int out1, int out2)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetWiring", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetWiring(dtr, rts, out1, out2);
        }

        /// <summary>
        /// Takes an index and returns a string from the control. Pairing it with CountVirtualPort
        /// gives a loop bound, but the wrapper itself checks no range.
        /// </summary>
        public virtual string EnumVirtualPort(int numberPort)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("EnumVirtualPort", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnumVirtualPort(numberPort);
        }

        public virtual int WriteStr(string @string)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("WriteStr", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WriteStr(@string);
        }

        /// <summary>
        /// Returns whatever string the control gives back, possibly empty; nothing is trimmed or
        /// decoded here.
        /// </summary>
        public virtual string ReadStr()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ReadStr", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReadStr();
        }

        /// <summary>
        /// Returns an untyped object, so callers must cast it to the concrete array type the
        /// control produces. count is forwarded as given.
        /// </summary>
        public virtual object ReadArray(int count)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ReadArray", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReadArray(count);
        }

        /// <summary>
        /// Takes an untyped object, so the type check happens on the control side, not in this
        /// wrapper.
        /// </summary>
        public virtual int WriteArray(object buffer)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("WriteArray", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WriteArray(buffer);
        }

        /// <summary>
        /// AxHost calls this override to hook up events. It uses ocx, so AttachInterfaces must have
        /// set it first; if ocx is null the cookie creation fails, the exception is swallowed and
        /// no events arrive.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The sink must exist before the cookie, because the cookie connects this exact
                // object to the control's connection point.
                this.eventMulticaster = new AxVSPortAxEventMulticaster(this);
                // Connects the sink to the control's connection point for the _IVSPortAxEvents
                // interface; the cookie is kept so DetachSink can undo the connection.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(global::VSPortLib._IVSPortAxEvents));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Counterpart of CreateSink, called by AxHost when tearing down event hookup.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // If CreateSink never produced a cookie, this call throws on the null field, and
                // the catch block below absorbs it along with any disconnect error.
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Called by AxHost once the COM object exists. It is the only place ocx is assigned, so
        /// every property and method depends on this succeeding.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // GetOcx returns the underlying COM object; the cast fails if it does not
                // implement IVSPortAx, and the catch leaves ocx null in that case.
                this.ocx = ((global::VSPortLib.IVSPortAx)(this.GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Backing delegate for OnRxChar. The events use explicit add and remove accessors, so each
        /// one needs its own private field like this, and the RaiseOn method reads it.
        /// </summary>
        private _IVSPortAxEvents_OnRxCharEventHandler rxCharHandler;

        private _IVSPortAxEvents_OnDTREventHandler dtrHandler;

        private _IVSPortAxEvents_OnRTSEventHandler rtsHandler;

        private _IVSPortAxEvents_OnRINGEventHandler ringHandler;

        private _IVSPortAxEvents_OnOpenCloseEventHandler openCloseHandler;

        private _IVSPortAxEvents_OnTimeoutsEventHandler timeoutsHandler;

        private _IVSPortAxEvents_OnLineControlEventHandler lineControlHandler;

        private _IVSPortAxEvents_OnHandflowEventHandler handflowHandler;

        private _IVSPortAxEvents_OnSpecialCharsEventHandler specialCharsHandler;

        private _IVSPortAxEvents_OnBaudRateEventHandler baudRateHandler;

        /// <summary>
        /// Backing delegate for OnEvent, read by RaiseOnOnEvent.
        /// </summary>
        private _IVSPortAxEvents_OnEventEventHandler eventHandler;
        /// <summary>
        /// OnRxChar Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnRxCharEventHandler OnRxChar
        {
            // Synchronized locks on this instance for the accessor's duration. Delegate += is a
            // read-combine-write on the field, so without the lock two concurrent subscriptions
            // could overwrite each other.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.rxCharHandler += value;
            }
            // Remove uses the same instance lock as add, so a subscribe and an unsubscribe cannot
            // interleave on the same field; removing a handler that was never added leaves the
            // field unchanged.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.rxCharHandler -= value;
            }
        }
        
        /// <summary>
        /// OnDTR Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnDTREventHandler OnDTR
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.dtrHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.dtrHandler -= value;
            }
        }
        
        /// <summary>
        /// OnRTS Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnRTSEventHandler OnRTS
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.rtsHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.rtsHandler -= value;
            }
        }
        
        /// <summary>
        /// OnRING Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnRINGEventHandler OnRING
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.ringHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.ringHandler -= value;
            }
        }
        
        /// <summary>
        /// OnOpenClose Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnOpenCloseEventHandler OnOpenClose
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.openCloseHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.openCloseHandler -= value;
            }
        }
        
        /// <summary>
        /// OnTimeouts Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnTimeoutsEventHandler OnTimeouts
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.timeoutsHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.timeoutsHandler -= value;
            }
        }
        
        /// <summary>
        /// OnLineControl Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnLineControlEventHandler OnLineControl
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.lineControlHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.lineControlHandler -= value;
            }
        }
        
        /// <summary>
        /// OnHandflow Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnHandflowEventHandler OnHandflow
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.handflowHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.handflowHandler -= value;
            }
        }
        
        /// <summary>
        /// OnSpecialChars Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnSpecialCharsEventHandler OnSpecialChars
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.specialCharsHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.specialCharsHandler -= value;
            }
        }
        
        /// <summary>
        /// OnBaudRate Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnBaudRateEventHandler OnBaudRate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.baudRateHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.baudRateHandler -= value;
            }
        }
        
        /// <summary>
        /// OnEvent Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnEventEventHandler OnEvent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.eventHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.eventHandler -= value;
            }
        }

        /// <summary>
        /// Backing delegate for OnBreak, kept in the same way as the others but declared next to
        /// its event.
        /// </summary>
        private _IVSPortAxEvents_OnBreakEventHandler breakHandler;
        /// <summary>
        /// OnBreak Event handler.
        /// </summary>
        public event _IVSPortAxEvents_OnBreakEventHandler OnBreak
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.breakHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.breakHandler -= value;
            }
        }
        
        /// <summary>
        /// Invokes the OnRxChar subscribers in subscription order on the calling thread. Nothing in
        /// this class calls it; being internal, it is meant for other types in the assembly.
        /// </summary>
        internal void RaiseOnOnRxChar(object sender, _IVSPortAxEvents_OnRxCharEvent e)
        {
            // With no subscribers the field is null, so the event is dropped without error.
            if ((this.rxCharHandler != null))
            {
                this.rxCharHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnDTR(object sender, _IVSPortAxEvents_OnDTREvent e)
        {
            if ((this.dtrHandler != null))
            {
                this.dtrHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnRTS(object sender, _IVSPortAxEvents_OnRTSEvent e)
        {
            if ((this.rtsHandler != null))
            {
                this.rtsHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnRING(object sender, _IVSPortAxEvents_OnRINGEvent e)
        {
            if ((this.ringHandler != null))
            {
                this.ringHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Same pattern for the open/close notification; the opened flag in the arguments carries
        /// the new state.
        /// </summary>
        internal void RaiseOnOnOpenClose(object sender, _IVSPortAxEvents_OnOpenCloseEvent e)
        {
            if ((this.openCloseHandler != null))
            {
                this.openCloseHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Passes the timeouts arguments object to subscribers exactly as received.
        /// </summary>
        internal void RaiseOnOnTimeouts(object sender, _IVSPortAxEvents_OnTimeoutsEvent e)
        {
            if ((this.timeoutsHandler != null))
            {
                this.timeoutsHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Passes the line-control arguments object unchanged to subscribers.
        /// </summary>
        internal void RaiseOnOnLineControl(object sender, _IVSPortAxEvents_OnLineControlEvent e)
        {
            if ((this.lineControlHandler != null))
            {
                this.lineControlHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnHandflow(object sender, _IVSPortAxEvents_OnHandflowEvent e)
        {
            if ((this.handflowHandler != null))
            {
                this.handflowHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnSpecialChars(object sender, _IVSPortAxEvents_OnSpecialCharsEvent e)
        {
            if ((this.specialCharsHandler != null))
            {
                this.specialCharsHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnBaudRate(object sender, _IVSPortAxEvents_OnBaudRateEvent e)
        {
            if ((this.baudRateHandler != null))
            {
                this.baudRateHandler(sender, e);
            }
        }
        
        internal void RaiseOnOnEvent(object sender, _IVSPortAxEvents_OnEventEvent e)
        {
            if ((this.eventHandler != null))
            {
                this.eventHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Last of the raise helpers, following the same null check then invoke on the calling
        /// thread.
        /// </summary>
        internal void RaiseOnOnBreak(object sender, _IVSPortAxEvents_OnBreakEvent e)
        {
            if ((this.breakHandler != null))
            {
                this.breakHandler(sender, e);
            }
        }
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnRxCharEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnRxCharEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnRxCharEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnRxCharEvent(int count)
        {
            this.count = count;
        }
        /// <summary>
        /// Public writable field instead of a property, so any handler can read or overwrite it on
        /// the shared arguments object.
        /// </summary>
        public int count;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnDTREventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnDTREvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnDTREvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnDTREvent(bool dtr)
        {
            this.dtr = dtr;
        }
        /// <summary>
        /// Public field holding the DTR state given to the constructor.
        /// </summary>
        public bool dtr;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnRTSEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnRTSEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnRTSEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnRTSEvent(bool rts)
        {
            this.rts = rts;
        }
        /// <summary>
        /// Public field holding the RTS state given to the constructor.
        /// </summary>
        public bool rts;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnRINGEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnRINGEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnRINGEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnRINGEvent(bool ring)
        {
            this.ring = ring;
        }
        /// <summary>
        /// Public field holding the RING state given to the constructor.
        /// </summary>
        public bool ring;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnOpenCloseEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnOpenCloseEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnOpenCloseEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnOpenCloseEvent(bool opened)
        {
            this.opened = opened;
        }
        /// <summary>
        /// Public field set from the constructor argument; handlers read it to tell an open from a
        /// close.
        /// </summary>
        public bool opened;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnTimeoutsEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnTimeoutsEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnTimeoutsEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnTimeoutsEvent(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant)
        {
            // Each constructor argument is copied into the field of the same name; the this.
            // prefix is needed because parameters and fields share names.
            this.readIntervalTimeout = readIntervalTimeout;
            this.readTotalTimeoutMultiplier = readTotalTimeoutMultiplier;
            this.readTotalTimeoutConstant = readTotalTimeoutConstant;
            this.writeTotalTimeoutMultiplier = writeTotalTimeoutMultiplier;
            this.writeTotalTimeoutConstant = writeTotalTimeoutConstant;
        }
        /// <summary>
        /// The five timeout fields mirror the SetTimeouts parameters one for one and in the same
        /// order.
        /// </summary>
        public int readIntervalTimeout;
        
        public int readTotalTimeoutMultiplier;
        
        public int readTotalTimeoutConstant;
        
        public int writeTotalTimeoutMultiplier;
        
        public int writeTotalTimeoutConstant;
    }
    
    /// <summary>
    /// Wrapper class for the '_IVSPortAxEvents_OnLineControlEventHandler' event.
    /// </summary>
    public class _IVSPortAxEvents_OnLineControlEvent
    {
        
        /// <summary>
        /// _IVSPortAxEvents_OnLineControlEvent constructor.
        /// </summary>
        public _IVSPortAxEvents_OnLineControlEvent(int stopBits, int parity, int wordLength)
        {
            // Copies each argument into its same-named field; the order matches SetLineControl's
            // parameters.
            this.stopBits = stopBits;
            this.parity = parity;
            this.wordLength = wordLength;
        }
        /// <summary>
        /// The three public fields match SetLineControl's stopBits, parity and wordLength, so a
        /// handler can feed them straight back into that call.
        /// </summary>
        public int stopBits;
        
        public int parity;
        
        public int wordLength;
    }
}
