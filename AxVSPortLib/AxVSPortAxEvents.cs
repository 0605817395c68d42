using System;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;
namespace AxVSPortLib
{
	[ClassInterface(ClassInterfaceType.None)]
	public class AxVSPortAxEventMulticaster : VSPortLib._IVSPortAxEvents
	{
		private AxVSPortAx parent;

		public AxVSPortAxEventMulticaster(AxVSPortAx parent)
		{
			this.parent = parent;
		}

		public virtual void OnRxChar(int count)
		{
			_IVSPortAxEvents_OnRxCharEvent e = new _IVSPortAxEvents_OnRxCharEvent(count);
			parent.RaiseOnOnRxChar(parent, e);
		}

		public virtual void OnDTR(bool dtr)
		{
			_IVSPortAxEvents_OnDTREvent e = new _IVSPortAxEvents_OnDTREvent(dtr);
			parent.RaiseOnOnDTR(parent, e);
		}

		public virtual void OnRTS(bool rts)
		{
			_IVSPortAxEvents_OnRTSEvent e = new _IVSPortAxEvents_OnRTSEvent(rts);
			parent.RaiseOnOnRTS(parent, e);
		}

		public virtual void OnRING(bool ring)
		{
			_IVSPortAxEvents_OnRINGEvent e = new _IVSPortAxEvents_OnRINGEvent(ring);
			parent.RaiseOnOnRING(parent, e);
		}

		public virtual void OnOpenClose(bool opened)
		{
			_IVSPortAxEvents_OnOpenCloseEvent e = new _IVSPortAxEvents_OnOpenCloseEvent(opened);
			parent.RaiseOnOnOpenClose(parent, e);
		}

		public virtual void OnTimeouts(int readIntervalTimeout, int readTotalTimeoutMultiplier, int readTotalTimeoutConstant, int writeTotalTimeoutMultiplier, int writeTotalTimeoutConstant)
		{
			_IVSPortAxEvents_OnTimeoutsEvent e = new _IVSPortAxEvents_OnTimeoutsEvent(readIntervalTimeout, readTotalTimeoutMultiplier, readTotalTimeoutConstant, writeTotalTimeoutMultiplier, writeTotalTimeoutConstant);
			parent.RaiseOnOnTimeouts(parent, e);
		}

		public virtual void OnLineControl(int stopBits, int parity, int wordLength)
		{
			_IVSPortAxEvents_OnLineControlEvent e = new _IVSPortAxEvents_OnLineControlEvent(stopBits, parity, wordLength);
			parent.RaiseOnOnLineControl(parent, e);
		}

		public virtual void OnHandflow(int controlHandShake, int flowReplace, int xOnLimit, int xOffLimit)
		{
			_IVSPortAxEvents_OnHandflowEvent e = new _IVSPortAxEvents_OnHandflowEvent(controlHandShake, flowReplace, xOnLimit, xOffLimit);
			parent.RaiseOnOnHandflow(parent, e);
		}

		public virtual void OnSpecialChars(int eofChar, int errorChar, int breakChar, int eventChar, int xOnChar, int xOffChar)
		{
			_IVSPortAxEvents_OnSpecialCharsEvent e = new _IVSPortAxEvents_OnSpecialCharsEvent(eofChar, errorChar, breakChar, eventChar, xOnChar, xOffChar);
			parent.RaiseOnOnSpecialChars(parent, e);
		}

		public virtual void OnBaudRate(int baudrate)
		{
			_IVSPortAxEvents_OnBaudRateEvent e = new _IVSPortAxEvents_OnBaudRateEvent(baudrate);
			parent.RaiseOnOnBaudRate(parent, e);
		}

		public virtual void OnEvent(int evtMask)
		{
			_IVSPortAxEvents_OnEventEvent e = new _IVSPortAxEvents_OnEventEvent(evtMask);
			parent.RaiseOnOnEvent(parent, e);
		}

		public virtual void OnBreak(bool bBreak)
		{
			_IVSPortAxEvents_OnBreakEvent e = new _IVSPortAxEvents_OnBreakEvent(bBreak);
			parent.RaiseOnOnBreak(parent, e);
		}
	}

	/// <summary>
	/// Event class for _IVSPortAxEvents.OnHandflowEvent
	/// </summary>
	public class _IVSPortAxEvents_OnHandflowEvent
	{
		public int controlHandShake;
		public int flowReplace;
		public int xOnLimit;
		public int xOffLimit;
		public _IVSPortAxEvents_OnHandflowEvent(int controlHandShake, int flowReplace, int xOnLimit, int xOffLimit)
		{
			this.controlHandShake = controlHandShake;
			this.flowReplace = flowReplace;
			this.xOnLimit = xOnLimit;
			this.xOffLimit = xOffLimit;
		}
	}
	/// <summary>
	/// Event class for _IVSPortAxEvents.OnSpecialCharsEvent
	/// </summary>
	public class _IVSPortAxEvents_OnSpecialCharsEvent
	{
		public int eofChar;
		public int errorChar;
		public int breakChar;
		public int eventChar;
		public int xOnChar;
		public int xOffChar;
		public _IVSPortAxEvents_OnSpecialCharsEvent(int eofChar, int errorChar, int breakChar, int eventChar, int xOnChar, int xOffChar)
		{
			this.eofChar = eofChar;
			this.errorChar = errorChar;
			this.breakChar = breakChar;
			this.eventChar = eventChar;
			this.xOnChar = xOnChar;
			this.xOffChar = xOffChar;
		}
	}
	/// <summary>
	/// Event class for _IVSPortAxEvents.OnBaudRateEvent
	/// </summary>
	public class _IVSPortAxEvents_OnBaudRateEvent
	{
		public int baudrate;
		public _IVSPortAxEvents_OnBaudRateEvent(int baudrate)
		{
			this.baudrate = baudrate;
		}
	}
	/// <summary>
	/// Event class for _IVSPortAxEvents.OnEventEvent
	/// </summary>
	public class _IVSPortAxEvents_OnEventEvent
	{
		public int evtMask;
		public _IVSPortAxEvents_OnEventEvent(int evtMask)
		{
			this.evtMask = evtMask;
		}
	}
	/// <summary>
	/// Event class for _IVSPortAxEvents.OnBreakEvent
	/// </summary>
	public class _IVSPortAxEvents_OnBreakEvent
	{
		public bool bBreak;
		public _IVSPortAxEvents_OnBreakEvent(bool bBreak)
		{
			this.bBreak = bBreak;
		}
	}
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnHandflowEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnHandflowEventHandler(object sender, _IVSPortAxEvents_OnHandflowEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnSpecialCharsEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnSpecialCharsEventHandler(object sender, _IVSPortAxEvents_OnSpecialCharsEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnBaudRateEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnBaudRateEventHandler(object sender, _IVSPortAxEvents_OnBaudRateEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnEventEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnEventEventHandler(object sender, _IVSPortAxEvents_OnEventEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnBreakEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnBreakEventHandler(object sender, _IVSPortAxEvents_OnBreakEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnDTREvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnDTREventHandler(object sender, _IVSPortAxEvents_OnDTREvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnLineControlEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnLineControlEventHandler(object sender, _IVSPortAxEvents_OnLineControlEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnOpenCloseEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnOpenCloseEventHandler(object sender, _IVSPortAxEvents_OnOpenCloseEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnRINGEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnRINGEventHandler(object sender, _IVSPortAxEvents_OnRINGEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnRTSEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnRTSEventHandler(object sender, _IVSPortAxEvents_OnRTSEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnRxCharEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnRxCharEventHandler(object sender, _IVSPortAxEvents_OnRxCharEvent e);
	/// <summary>
	/// Delegate declaration for _IVSPortAxEvents.OnTimeoutsEvent
	/// </summary>
	public delegate void _IVSPortAxEvents_OnTimeoutsEventHandler(object sender, _IVSPortAxEvents_OnTimeoutsEvent e);


}
