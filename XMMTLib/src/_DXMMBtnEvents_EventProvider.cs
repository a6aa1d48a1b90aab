/*
 * Connects .NET event handlers to COM connection points and passes COM event calls back to those
 * handlers. Each event provider wraps a COM object as an IConnectionPointContainer and finds its
 * connection point the first time a handler is added. Each add creates a new sink helper, advises
 * it and stores the cookie and delegate in it; each remove unadvises the matching helper. When the
 * last helper of a provider is removed, the connection point is released and the next add looks it
 * up again. The sink helpers implement the COM source interfaces and forward each call to the
 * delegate stored in them, if one is set.
 */
namespace XMMTLib
{
	internal sealed partial class _DXMMXYEvents_EventProvider : global::XMMTLib._DXMMXYEvents_Event, global::System.IDisposable
	{
		/// <summary>
		/// The COM object handed to the constructor, cast once; it is used only in Init to look up
		/// the connection point.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Helpers advised on this provider, shared by both events; it is null before the first add
		/// and again after the last remove, and at those times m_ConnectionPoint is null too.
		/// </summary>
		private global::System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Null means not connected; add accessors test this field to decide whether Init must run
		/// first.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Finds the connection point for one source interface and starts an empty helper list; it
		/// runs under the provider lock from an add accessor.
		/// </summary>
		private void Init()
		{
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint ppCP = null;
			// The interface ID of the event source interface, built from a fixed 16-byte array in
			// Guid byte order.
			global::System.Guid riid = new global::System.Guid(new byte[]
			{
				180,
				88,
				254,
				21,
				82,
				81,
				6,
				78,
				182,
				231,
				181,
				194,
				212,
				10,
				248,
				132
			});
			this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
			this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)ppCP;
			// A fresh list is made here so that the list and the connection point are set up
			// together and stay in step.
			this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
		}

		/// <summary>
		/// Every add creates its own helper and its own Advise cookie, so adding the same handler
		/// twice gives two helpers and two COM connections.
		/// </summary>
		public event global::XMMTLib._DXMMXYEvents_OnLButtonClickEventHandler OnLButtonClick
		{
			add
			{
				// lockTaken lets the finally block exit the monitor only if Enter really took it,
				// even when Enter itself throws.
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					// Lazy connect: the first add, or the first add after the last remove released
					// the connection point, runs Init.
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					global::XMMTLib._DXMMXYEvents_SinkHelper _DXMMXYEvents_SinkHelper = new global::XMMTLib._DXMMXYEvents_SinkHelper();
					int pdwCookie = 0;
					// If Advise throws, the helper is never added to the list and the exception
					// leaves through the finally block, which releases the lock.
					this.m_ConnectionPoint.Advise(_DXMMXYEvents_SinkHelper, out pdwCookie);
					_DXMMXYEvents_SinkHelper.m_dwCookie = pdwCookie;
					_DXMMXYEvents_SinkHelper.m_OnLButtonClickDelegate = value;
					// The list is what remove searches; a helper that is advised but missing from
					// the list could never be unadvised.
					this.m_aEventSinkHelpers.Add(_DXMMXYEvents_SinkHelper);
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
			remove
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					// With no list there is nothing to remove, so removing a handler that was
					// never added, or that was removed already, does nothing.
					if (this.m_aEventSinkHelpers != null)
					{
						// count is read before RemoveAt, so count <= 1 below means the list has
						// just become empty.
						int count = this.m_aEventSinkHelpers.Count;
						int i = 0;
						if (i < count)
						{
							while (true)
							{
								global::XMMTLib._DXMMXYEvents_SinkHelper _DXMMXYEvents_SinkHelper = (global::XMMTLib._DXMMXYEvents_SinkHelper)this.m_aEventSinkHelpers[i];
								// Delegate Equals compares target and method, so a new delegate
								// built for the same method on the same object matches. Only the
								// first match is removed; a handler added twice needs two removes.
								if (_DXMMXYEvents_SinkHelper.m_OnLButtonClickDelegate != null && _DXMMXYEvents_SinkHelper.m_OnLButtonClickDelegate.Equals(value))
								{
									this.m_aEventSinkHelpers.RemoveAt(i);
									// The cookie stored at add time names this helper's connection
									// to the COM object.
									this.m_ConnectionPoint.Unadvise(_DXMMXYEvents_SinkHelper.m_dwCookie);
									// Example: helpers A (left click) and B (right click) give
									// count 2 when A is removed, so the connection stays; removing
									// B then sees count 1 and releases it.
									if (count <= 1)
									{
										// After this the provider is back in its first state, and
										// the next add calls Init again.
										global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
									}
									break;
								}
								i++;
								if (i >= count)
								{
									break;
								}
							}
						}
					}
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
		}

		/// <summary>
		/// Same add and remove logic as OnLButtonClick, but it stores and compares
		/// m_OnRButtonClickDelegate; both events share one helper list and one lock on this.
		/// </summary>
		public event global::XMMTLib._DXMMXYEvents_OnRButtonClickEventHandler OnRButtonClick
		{
			add
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					global::XMMTLib._DXMMXYEvents_SinkHelper _DXMMXYEvents_SinkHelper = new global::XMMTLib._DXMMXYEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(_DXMMXYEvents_SinkHelper, out pdwCookie);
					_DXMMXYEvents_SinkHelper.m_dwCookie = pdwCookie;
					_DXMMXYEvents_SinkHelper.m_OnRButtonClickDelegate = value;
					this.m_aEventSinkHelpers.Add(_DXMMXYEvents_SinkHelper);
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
			remove
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						int i = 0;
						if (i < count)
						{
							while (true)
							{
								global::XMMTLib._DXMMXYEvents_SinkHelper _DXMMXYEvents_SinkHelper = (global::XMMTLib._DXMMXYEvents_SinkHelper)this.m_aEventSinkHelpers[i];
								if (_DXMMXYEvents_SinkHelper.m_OnRButtonClickDelegate != null && _DXMMXYEvents_SinkHelper.m_OnRButtonClickDelegate.Equals(value))
								{
									this.m_aEventSinkHelpers.RemoveAt(i);
									this.m_ConnectionPoint.Unadvise(_DXMMXYEvents_SinkHelper.m_dwCookie);
									if (count <= 1)
									{
										global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
									}
									break;
								}
								i++;
								if (i >= count)
								{
									break;
								}
							}
						}
					}
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
		}

		/// <summary>
		/// Nothing COM-related happens here beyond the cast, which throws InvalidCastException if
		/// the object is not a connection point container; the connection point is looked up on the
		/// first add.
		/// </summary>
		public _DXMMXYEvents_EventProvider(object RCWObject)
		{
			this.m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)RCWObject;
		}

		/// <summary>
		/// Only suppresses finalization; it does not unadvise helpers or release the connection
		/// point, so sinks stay advised until removed through the remove accessors.
		/// </summary>
		public void Dispose()
		{
			global::System.GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	/// ClassInterfaceType.None exposes only the implemented source interface to COM, and FHidden
	/// marks the class as hidden in the type library.
	/// </summary>
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None), global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DXMMBtnEvents_SinkHelper : global::XMMTLib._DXMMBtnEvents
	{
		/// <summary>
		/// The provider sets exactly one of these delegate fields per helper, so a helper answers
		/// only the event it was created for.
		/// </summary>
		public global::XMMTLib._DXMMBtnEvents_OnLButtonClickEventHandler m_OnLButtonClickDelegate;

		public global::XMMTLib._DXMMBtnEvents_OnRButtonClickEventHandler m_OnRButtonClickDelegate;

		public global::XMMTLib._DXMMBtnEvents_DblClickEventHandler m_DblClickDelegate;

		/// <summary>
		/// The Advise cookie, kept so the provider's remove accessor can call Unadvise for this
		/// helper.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// The COM source calls this; with no delegate set the call does nothing, which also covers
		/// helpers created for another event.
		/// </summary>
		public void OnLButtonClick()
		{
			if (this.m_OnLButtonClickDelegate != null)
			{
				this.m_OnLButtonClickDelegate();
			}
		}

		public void OnRButtonClick()
		{
			if (this.m_OnRButtonClickDelegate != null)
			{
				this.m_OnRButtonClickDelegate();
			}
		}

		public void DblClick()
		{
			if (this.m_DblClickDelegate != null)
			{
				this.m_DblClickDelegate();
			}
		}

		/// <summary>
		/// Internal, so helpers are created only within this assembly, by the event providers.
		/// </summary>
		internal _DXMMBtnEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_OnLButtonClickDelegate = null;
			this.m_OnRButtonClickDelegate = null;
			this.m_DblClickDelegate = null;
		}
	}

	internal sealed partial class _DXMMBtnEvents_EventProvider : global::XMMTLib._DXMMBtnEvents_Event, global::System.IDisposable
	{
		/// <summary>
		/// Same wrapped COM object as in the other provider, but it is searched for this provider's
		/// source interface.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Shared by all three events of this provider; it is null before the first add and after
		/// the last remove.
		/// </summary>
		private global::System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Null means not connected; it is set only by Init and cleared by a remove that empties
		/// the list.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Same steps as the other provider's Init, with a different interface ID built from its
		/// own 16-byte array.
		/// </summary>
		private void Init()
		{
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint ppCP = null;
			global::System.Guid riid = new global::System.Guid(new byte[]
			{
				105,
				207,
				222,
				195,
				188,
				195,
				124,
				66,
				156,
				243,
				75,
				230,
				26,
				174,
				158,
				255
			});
			this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
			this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)ppCP;
			this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
		}

		/// <summary>
		/// Pattern shared by all three events here: add advises a new helper holding the delegate,
		/// and remove unadvises the first helper whose delegate equals the one given.
		/// </summary>
		public event global::XMMTLib._DXMMBtnEvents_OnLButtonClickEventHandler OnLButtonClick
		{
			add
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					// Runs Init on the first add and after a remove has released the connection
					// point.
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = new global::XMMTLib._DXMMBtnEvents_SinkHelper();
					int pdwCookie = 0;
					// Advise happens before the delegate is stored; the sink's null check keeps an
					// early callback from calling a null delegate.
					this.m_ConnectionPoint.Advise(_DXMMBtnEvents_SinkHelper, out pdwCookie);
					_DXMMBtnEvents_SinkHelper.m_dwCookie = pdwCookie;
					_DXMMBtnEvents_SinkHelper.m_OnLButtonClickDelegate = value;
					this.m_aEventSinkHelpers.Add(_DXMMBtnEvents_SinkHelper);
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
			remove
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						int i = 0;
						if (i < count)
						{
							while (true)
							{
								global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = (global::XMMTLib._DXMMBtnEvents_SinkHelper)this.m_aEventSinkHelpers[i];
								// Only m_OnLButtonClickDelegate is compared, so a right-click or
								// double-click helper holding the same delegate is not matched
								// here.
								if (_DXMMBtnEvents_SinkHelper.m_OnLButtonClickDelegate != null && _DXMMBtnEvents_SinkHelper.m_OnLButtonClickDelegate.Equals(value))
								{
									this.m_aEventSinkHelpers.RemoveAt(i);
									this.m_ConnectionPoint.Unadvise(_DXMMBtnEvents_SinkHelper.m_dwCookie);
									// count was taken before RemoveAt; a value of 1 means this
									// helper was the last one for any of the three events.
									if (count <= 1)
									{
										global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
									}
									break;
								}
								i++;
								if (i >= count)
								{
									break;
								}
							}
						}
					}
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
		}

		/// <summary>
		/// Same as OnLButtonClick but uses m_OnRButtonClickDelegate; it takes the same lock on
		/// this, so adds and removes of all three events are serialized.
		/// </summary>
		public event global::XMMTLib._DXMMBtnEvents_OnRButtonClickEventHandler OnRButtonClick
		{
			add
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = new global::XMMTLib._DXMMBtnEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(_DXMMBtnEvents_SinkHelper, out pdwCookie);
					_DXMMBtnEvents_SinkHelper.m_dwCookie = pdwCookie;
					_DXMMBtnEvents_SinkHelper.m_OnRButtonClickDelegate = value;
					this.m_aEventSinkHelpers.Add(_DXMMBtnEvents_SinkHelper);
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
			remove
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						int i = 0;
						if (i < count)
						{
							while (true)
							{
								global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = (global::XMMTLib._DXMMBtnEvents_SinkHelper)this.m_aEventSinkHelpers[i];
								if (_DXMMBtnEvents_SinkHelper.m_OnRButtonClickDelegate != null && _DXMMBtnEvents_SinkHelper.m_OnRButtonClickDelegate.Equals(value))
								{
									this.m_aEventSinkHelpers.RemoveAt(i);
									this.m_ConnectionPoint.Unadvise(_DXMMBtnEvents_SinkHelper.m_dwCookie);
									if (count <= 1)
									{
										global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
									}
									break;
								}
								i++;
								if (i >= count)
								{
									break;
								}
							}
						}
					}
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern again, using m_DblClickDelegate; once a remove empties the list, the next
		/// add of any event reconnects.
		/// </summary>
		public event global::XMMTLib._DXMMBtnEvents_DblClickEventHandler DblClick
		{
			add
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = new global::XMMTLib._DXMMBtnEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(_DXMMBtnEvents_SinkHelper, out pdwCookie);
					_DXMMBtnEvents_SinkHelper.m_dwCookie = pdwCookie;
					// Only this field is set, so the helper's OnLButtonClick and OnRButtonClick
					// methods stay no-ops.
					_DXMMBtnEvents_SinkHelper.m_DblClickDelegate = value;
					this.m_aEventSinkHelpers.Add(_DXMMBtnEvents_SinkHelper);
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
			remove
			{
				bool lockTaken = false;
				try
				{
					global::System.Threading.Monitor.Enter(this, ref lockTaken);
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						int i = 0;
						if (i < count)
						{
							while (true)
							{
								global::XMMTLib._DXMMBtnEvents_SinkHelper _DXMMBtnEvents_SinkHelper = (global::XMMTLib._DXMMBtnEvents_SinkHelper)this.m_aEventSinkHelpers[i];
								// A null value never matches, because helpers whose delegate is
								// null are skipped by the first test.
								if (_DXMMBtnEvents_SinkHelper.m_DblClickDelegate != null && _DXMMBtnEvents_SinkHelper.m_DblClickDelegate.Equals(value))
								{
									this.m_aEventSinkHelpers.RemoveAt(i);
									this.m_ConnectionPoint.Unadvise(_DXMMBtnEvents_SinkHelper.m_dwCookie);
									if (count <= 1)
									{
										global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
									}
									break;
								}
								i++;
								if (i >= count)
								{
									break;
								}
							}
						}
					}
				}
				finally
				{
					if (lockTaken)
					{
						global::System.Threading.Monitor.Exit(this);
					}
				}
			}
		}

		/// <summary>
		/// The connection point is not looked up here; the first add does that through Init.
		/// </summary>
		public _DXMMBtnEvents_EventProvider(object RCWObject)
		{
			this.m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)RCWObject;
		}

		/// <summary>
		/// Suppresses finalization only; advised sinks and the connection point are left as they
		/// are.
		/// </summary>
		public void Dispose()
		{
			global::System.GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	/// Sink for a larger source interface; no provider for it appears here, so only its forwarding
	/// behavior is shown.
	/// </summary>
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None), global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class _DXMMREvents_SinkHelper : global::XMMTLib._DXMMREvents
	{
		/// <summary>
		/// Each event has its own delegate field; a helper forwards only the events whose delegate
		/// field is non-null.
		/// </summary>
		public global::XMMTLib._DXMMREvents_OnConnectedEventHandler m_OnConnectedDelegate;

		public global::XMMTLib._DXMMREvents_OnCharRcvdEventHandler m_OnCharRcvdDelegate;

		public global::XMMTLib._DXMMREvents_OnPttEventEventHandler m_OnPttEventDelegate;

		public global::XMMTLib._DXMMREvents_OnDisconnectedEventHandler m_OnDisconnectedDelegate;

		public global::XMMTLib._DXMMREvents_OnNotifyNMMREventHandler m_OnNotifyNMMRDelegate;

		public global::XMMTLib._DXMMREvents_OnNotchChangedEventHandler m_OnNotchChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnViewChangedEventHandler m_OnViewChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnSwitchChangedEventHandler m_OnSwitchChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnFreqChangedEventHandler m_OnFreqChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnBaudChangedEventHandler m_OnBaudChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnNotifyFFTEventHandler m_OnNotifyFFTDelegate;

		public global::XMMTLib._DXMMREvents_OnNotifyXYEventHandler m_OnNotifyXYDelegate;

		public global::XMMTLib._DXMMREvents_OnRadioFreqChangedEventHandler m_OnRadioFreqChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnRadioNameChangedEventHandler m_OnRadioNameChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnComNameChangedEventHandler m_OnComNameChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnFigChangedEventHandler m_OnFigChangedDelegate;

		public global::XMMTLib._DXMMREvents_OnTranslateMessageEventHandler m_OnTranslateMessageDelegate;

		/// <summary>
		/// Cookie slot for the Advise call that connects this helper.
		/// </summary>
		public int m_dwCookie;

		public void OnConnected()
		{
			if (this.m_OnConnectedDelegate != null)
			{
				this.m_OnConnectedDelegate();
			}
		}

		public void OnCharRcvd(short KeyCode)
		{
			if (this.m_OnCharRcvdDelegate != null)
			{
				this.m_OnCharRcvdDelegate(KeyCode);
			}
		}

		public void OnPttEvent(short PttState)
		{
			if (this.m_OnPttEventDelegate != null)
			{
				this.m_OnPttEventDelegate(PttState);
			}
		}

		public void OnDisconnected(short Code)
		{
			if (this.m_OnDisconnectedDelegate != null)
			{
				this.m_OnDisconnectedDelegate(Code);
			}
		}

		/// <summary>
		/// hwCmd is passed by reference, so a value the handler writes goes back to the COM caller.
		/// </summary>
		public void OnNotifyNMMR(ref int hwCmd)
		{
			if (this.m_OnNotifyNMMRDelegate != null)
			{
				this.m_OnNotifyNMMRDelegate(ref hwCmd);
			}
		}

		public void OnNotchChanged(short Notch, short notchBW)
		{
			if (this.m_OnNotchChangedDelegate != null)
			{
				this.m_OnNotchChangedDelegate(Notch, notchBW);
			}
		}

		public void OnViewChanged(int view)
		{
			if (this.m_OnViewChangedDelegate != null)
			{
				this.m_OnViewChangedDelegate(view);
			}
		}

		public void OnSwitchChanged(int Switch)
		{
			if (this.m_OnSwitchChangedDelegate != null)
			{
				this.m_OnSwitchChangedDelegate(Switch);
			}
		}

		public void OnFreqChanged(short Shift, short BW)
		{
			if (this.m_OnFreqChangedDelegate != null)
			{
				this.m_OnFreqChangedDelegate(Shift, BW);
			}
		}

		public void OnBaudChanged(short baud)
		{
			if (this.m_OnBaudChangedDelegate != null)
			{
				this.m_OnBaudChangedDelegate(baud);
			}
		}

		/// <summary>
		/// FTData is passed by reference together with the channel count and attenuation, so the
		/// handler gets the caller's reference and not a copy, and its writes reach the caller.
		/// </summary>
		public void OnNotifyFFT(ref short FTData, short numberOfChannels, short attenuation)
		{
			if (this.m_OnNotifyFFTDelegate != null)
			{
				this.m_OnNotifyFFTDelegate(ref FTData, numberOfChannels, attenuation);
			}
		}

		/// <summary>
		/// By-reference argument, forwarded as is; changes the handler makes reach the COM caller.
		/// </summary>
		public void OnNotifyXY(ref int hwPhosphorSurface)
		{
			if (this.m_OnNotifyXYDelegate != null)
			{
				this.m_OnNotifyXYDelegate(ref hwPhosphorSurface);
			}
		}

		public void OnRadioFreqChanged(int RadioFreq)
		{
			if (this.m_OnRadioFreqChangedDelegate != null)
			{
				this.m_OnRadioFreqChangedDelegate(RadioFreq);
			}
		}

		/// <summary>
		/// The string is forwarded unchanged; a null name reaches the handler as null.
		/// </summary>
		public void OnRadioNameChanged(string NewName)
		{
			if (this.m_OnRadioNameChangedDelegate != null)
			{
				this.m_OnRadioNameChangedDelegate(NewName);
			}
		}

		public void OnComNameChanged(string NewName)
		{
			if (this.m_OnComNameChangedDelegate != null)
			{
				this.m_OnComNameChangedDelegate(NewName);
			}
		}

		public void OnFigChanged(short NewFig)
		{
			if (this.m_OnFigChangedDelegate != null)
			{
				this.m_OnFigChangedDelegate(NewFig);
			}
		}

		public void OnTranslateMessage(int eState, int dwDataxx4)
		{
			if (this.m_OnTranslateMessageDelegate != null)
			{
				this.m_OnTranslateMessageDelegate(eState, dwDataxx4);
			}
		}

		/// <summary>
		/// Internal constructor; every delegate starts null, so each event method does nothing
		/// until a delegate is set.
		/// </summary>
		internal _DXMMREvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_OnConnectedDelegate = null;
			this.m_OnCharRcvdDelegate = null;
			this.m_OnPttEventDelegate = null;
			this.m_OnDisconnectedDelegate = null;
			this.m_OnNotifyNMMRDelegate = null;
			this.m_OnNotchChangedDelegate = null;
			this.m_OnViewChangedDelegate = null;
			this.m_OnSwitchChangedDelegate = null;
			this.m_OnFreqChangedDelegate = null;
			this.m_OnBaudChangedDelegate = null;
			this.m_OnNotifyFFTDelegate = null;
			this.m_OnNotifyXYDelegate = null;
			this.m_OnRadioFreqChangedDelegate = null;
			this.m_OnRadioNameChangedDelegate = null;
			this.m_OnComNameChangedDelegate = null;
			this.m_OnFigChangedDelegate = null;
			this.m_OnTranslateMessageDelegate = null;
		}
	}
}
