/*
 * Connects COM connection-point events to .NET delegates. _DXMMTEvents_EventProvider wraps a COM
 * object's IConnectionPointContainer, and the first handler added for any of its events makes Init
 * look up a single connection point. Each added handler gets its own _DXMMTEvents_SinkHelper,
 * which is registered with Advise and kept in a list together with the cookie Advise returns. When
 * the COM object raises an event, it calls the sink's interface method, and that method forwards
 * the call to the one delegate the sink holds, or does nothing if that slot is empty. Removing a
 * handler unadvises its sink, and removing the last sink releases the connection point so the next
 * add starts from scratch. _DXMMWaterEvents_SinkHelper forwards a second event interface in the
 * same way.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace XMMTLib
{
	#pragma warning disable 1591

	#region Event interfaces

	/// <summary>
	/// Implements the _DXMMTEvents callback interface and has one delegate slot per event. The
	/// provider's add accessors fill exactly one slot per sink, so every other callback on a given
	/// sink finds null and does nothing.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _DXMMTEvents_SinkHelper : _DXMMTEvents
	{
		public _DXMMTEvents_OnPttEventEventHandler m_OnPttEventDelegate;

		public _DXMMTEvents_OnBusyEventEventHandler m_OnBusyEventDelegate;

		public _DXMMTEvents_OnDisconnectedEventHandler m_OnDisconnectedDelegate;

		public _DXMMTEvents_OnCharRcvdEventHandler m_OnCharRcvdDelegate;

		public _DXMMTEvents_OnConnectedEventHandler m_OnConnectedDelegate;

		public _DXMMTEvents_OnMessageResultEventHandler m_OnMessageResultDelegate;

		public _DXMMTEvents_OnNotifyNMMTEventHandler m_OnNotifyNMMTDelegate;

		public _DXMMTEvents_OnNotifyXYEventHandler m_OnNotifyXYDelegate;

		public _DXMMTEvents_OnNotifyFFTEventHandler m_OnNotifyFFTDelegate;

		public _DXMMTEvents_OnGetProfileNameEventHandler m_OnGetProfileNameDelegate;

		/// <summary>
		/// Cookie that IConnectionPoint.Advise returned for this sink; the provider hands it back
		/// to Unadvise when the matching handler is removed. It is 0 until the provider assigns it
		/// after Advise.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Every callback follows one pattern: test this sink's delegate for null, then invoke it
		/// with the arguments unchanged. Events of a kind this sink was not created for stop here.
		/// </summary>
		public void OnPttEvent(short isConnect, short SemaphoreInUse)
		{
			if (this.m_OnPttEventDelegate != null)
			{
				this.m_OnPttEventDelegate(isConnect, SemaphoreInUse);
			}
		}

		public void OnBusyEvent(short isConnect, short freewareTime)
		{
			if (this.m_OnBusyEventDelegate != null)
			{
				this.m_OnBusyEventDelegate(isConnect, freewareTime);
			}
		}

		public void OnDisconnected(short Reason)
		{
			if (this.m_OnDisconnectedDelegate != null)
			{
				this.m_OnDisconnectedDelegate(Reason);
			}
		}

		public void OnCharRcvd(short ucKeyCode, short shsStatus)
		{
			if (this.m_OnCharRcvdDelegate != null)
			{
				this.m_OnCharRcvdDelegate(ucKeyCode, shsStatus);
			}
		}

		public void OnConnected(short newStatus)
		{
			if (this.m_OnConnectedDelegate != null)
			{
				this.m_OnConnectedDelegate(newStatus);
			}
		}

		public void OnMessageResult(short module, int cookie, int MessageCode, int Result)
		{
			if (this.m_OnMessageResultDelegate != null)
			{
				this.m_OnMessageResultDelegate(module, cookie, MessageCode, Result);
			}
		}

		/// <summary>
		/// Notice is forwarded by ref, so a value the handler writes lands in this method's ref
		/// parameter and is visible to the caller.
		/// </summary>
		public void OnNotifyNMMT(short Kind, ref int Notice)
		{
			if (this.m_OnNotifyNMMTDelegate != null)
			{
				this.m_OnNotifyNMMTDelegate(Kind, ref Notice);
			}
		}

		public void OnNotifyXY(short iPos, ref int pXY)
		{
			if (this.m_OnNotifyXYDelegate != null)
			{
				this.m_OnNotifyXYDelegate(iPos, ref pXY);
			}
		}

		/// <summary>
		/// pData is forwarded by ref alongside Length and PadLength, which pass through untouched;
		/// this method does no checking of them.
		/// </summary>
		public void OnNotifyFFT(short Kind, ref short pData, short Length, short PadLength)
		{
			if (this.m_OnNotifyFFTDelegate != null)
			{
				this.m_OnNotifyFFTDelegate(Kind, ref pData, Length, PadLength);
			}
		}

		/// <summary>
		/// pName is passed straight through, so whatever the marshaller produced, null included,
		/// reaches the handler.
		/// </summary>
		public void OnGetProfileName(short index, short num, string pName)
		{
			if (this.m_OnGetProfileNameDelegate != null)
			{
				this.m_OnGetProfileNameDelegate(index, num, pName);
			}
		}

		/// <summary>
		/// Internal, so only this assembly creates sinks. Every slot starts null and the cookie
		/// starts at 0 until the provider fills them in after Advise.
		/// </summary>
		internal _DXMMTEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_OnPttEventDelegate = null;
			this.m_OnBusyEventDelegate = null;
			this.m_OnDisconnectedDelegate = null;
			this.m_OnCharRcvdDelegate = null;
			this.m_OnConnectedDelegate = null;
			this.m_OnMessageResultDelegate = null;
			this.m_OnNotifyNMMTDelegate = null;
			this.m_OnNotifyXYDelegate = null;
			this.m_OnNotifyFFTDelegate = null;
			this.m_OnGetProfileNameDelegate = null;
		}
	}

	internal sealed partial class _DXMMTEvents_EventProvider : _DXMMTEvents_Event, IDisposable
	{
		/// <summary>
		/// Set once by the constructor. Init asks it for the connection point each time the
		/// provider goes from zero handlers to one.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one sink per added handler, in the order they were added. It is null before the
		/// first add and again after the last remove, which are the same times m_ConnectionPoint is
		/// null.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Shared by every event on this provider. A null value also serves as the not-initialized
		/// flag that each add accessor checks.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Finds the connection point for the event interface identified by the GUID below and
		/// starts a fresh, empty sink list. Callers hold the lock and call this only while
		/// m_ConnectionPoint is null, and in that state the list is null too, so no advised sinks
		/// are dropped.
		/// </summary>
		private void Init()
		{
			IConnectionPoint ppCP = null;
			// Guid(byte[]) requires exactly 16 bytes, and it reads the first three groups
			// little-endian, so the byte order differs from the GUID's text form.
			Guid dispatchGUID = new Guid(new byte[]
			{
				6,
				39,
				100,
				57,
				91,
				212,
				169,
				70,
				150,
				133,
				199,
				67,
				109,
				245,
				97,
				56
			});
			this.m_ConnectionPointContainer.FindConnectionPoint(ref dispatchGUID, out ppCP);
			this.m_ConnectionPoint = (IConnectionPoint)ppCP;
			this.m_aEventSinkHelpers = new ArrayList();
		}

		public event _DXMMTEvents_OnPttEventEventHandler OnPttEvent
		{
			add
			{
				// Locks on the provider itself, so adds and removes for all events on this
				// instance run one at a time.
				lock (this)
				{
					// Lazy setup: nothing is connected to the COM object until the first handler
					// is added, and the same happens again after the last handler is removed.
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					// A new sink is made for every add, even for a delegate added before. Adding
					// the same delegate twice therefore advises twice and needs two removes.
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					// Advise gives the sink to the COM object and returns the cookie that
					// identifies this registration; the cookie and delegate are then stored on the
					// sink.
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnPttEventDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					// If nothing was ever added, or everything has been removed, the list is null
					// and the call does nothing. A delegate with no matching sink is ignored the
					// same way.
					if (this.m_aEventSinkHelpers != null)
					{
						// count is read before RemoveAt, and the loop breaks right after a
						// removal, so the shrinking list is never indexed past its end and only
						// the first matching sink is removed.
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							// Delegate.Equals compares target, method and invocation list, so a
							// freshly built delegate for the same method and object still matches
							// the stored one.
							if (sinkHelper.m_OnPttEventDelegate != null && sinkHelper.m_OnPttEventDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								// Unadvise with the stored cookie stops the COM object from
								// calling this sink.
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								// count includes sinks of every event, so count <= 1 means the
								// list is now empty. For example, one OnPttEvent and one
								// OnConnected handler give count 2, which keeps the connection;
								// removing the remaining handler later sees count 1 and releases
								// it.
								if (count <= 1)
								{
									// Releasing and nulling both fields returns the provider to
									// its starting state, so the next add of any event calls Init
									// again.
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same add and remove pattern as OnPttEvent. The handler is stored in
		/// m_OnBusyEventDelegate, and remove matches only that slot, so the same delegate added to
		/// another event is left alone.
		/// </summary>
		public event _DXMMTEvents_OnBusyEventEventHandler OnBusyEvent
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnBusyEventDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnBusyEventDelegate != null && sinkHelper.m_OnBusyEventDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the sink carries the handler in m_OnDisconnectedDelegate.
		/// </summary>
		public event _DXMMTEvents_OnDisconnectedEventHandler OnDisconnected
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnDisconnectedDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnDisconnectedDelegate != null && sinkHelper.m_OnDisconnectedDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								// This handler may be the last one of any kind, and in that case
								// the shared connection point is released even though it was first
								// obtained for another event.
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnCharRcvdDelegate on its own sink.
		/// </summary>
		public event _DXMMTEvents_OnCharRcvdEventHandler OnCharRcvd
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnCharRcvdDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnCharRcvdDelegate != null && sinkHelper.m_OnCharRcvdDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnConnectedDelegate.
		/// </summary>
		public event _DXMMTEvents_OnConnectedEventHandler OnConnected
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnConnectedDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnConnectedDelegate != null && sinkHelper.m_OnConnectedDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnMessageResultDelegate.
		/// </summary>
		public event _DXMMTEvents_OnMessageResultEventHandler OnMessageResult
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnMessageResultDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnMessageResultDelegate != null && sinkHelper.m_OnMessageResultDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnNotifyNMMTDelegate, and the sink passes Notice to
		/// it by ref.
		/// </summary>
		public event _DXMMTEvents_OnNotifyNMMTEventHandler OnNotifyNMMT
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnNotifyNMMTDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnNotifyNMMTDelegate != null && sinkHelper.m_OnNotifyNMMTDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnNotifyXYDelegate.
		/// </summary>
		public event _DXMMTEvents_OnNotifyXYEventHandler OnNotifyXY
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnNotifyXYDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnNotifyXYDelegate != null && sinkHelper.m_OnNotifyXYDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnNotifyFFTDelegate.
		/// </summary>
		public event _DXMMTEvents_OnNotifyFFTEventHandler OnNotifyFFT
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnNotifyFFTDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnNotifyFFTDelegate != null && sinkHelper.m_OnNotifyFFTDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same pattern; the handler sits in m_OnGetProfileNameDelegate.
		/// </summary>
		public event _DXMMTEvents_OnGetProfileNameEventHandler OnGetProfileName
		{
			add
			{
				lock (this)
				{
					if (this.m_ConnectionPoint == null)
					{
						this.Init();
					}
					_DXMMTEvents_SinkHelper sinkHelper = new _DXMMTEvents_SinkHelper();
					int pdwCookie = 0;
					this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
					sinkHelper.m_dwCookie = pdwCookie;
					sinkHelper.m_OnGetProfileNameDelegate = value;
					this.m_aEventSinkHelpers.Add(sinkHelper);
				}
			}
			remove
			{
				lock (this)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						int count = this.m_aEventSinkHelpers.Count;
						for (int i = 0; i < count; i++)
						{
							_DXMMTEvents_SinkHelper sinkHelper = (_DXMMTEvents_SinkHelper)this.m_aEventSinkHelpers[i];
							if (sinkHelper.m_OnGetProfileNameDelegate != null && sinkHelper.m_OnGetProfileNameDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								// As in every remove, a count of 1 before removal means this was
								// the last sink on the provider.
								if (count <= 1)
								{
									Marshal.ReleaseComObject(this.m_ConnectionPoint);
									this.m_ConnectionPoint = null;
									this.m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// The cast throws InvalidCastException if the object does not implement
		/// IConnectionPointContainer. No COM call is made until the first handler is added.
		/// </summary>
		public _DXMMTEvents_EventProvider(object container_)
		{
			this.m_ConnectionPointContainer = (IConnectionPointContainer)container_;
		}

		/// <summary>
		/// Uses reflection to invoke the non-public instance Finalize method of the runtime type,
		/// then suppresses finalization so the runtime does not run it again for this object.
		/// </summary>
		public void Dispose()
		{
			this.GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	/// Uses the same forwarding scheme as _DXMMTEvents_SinkHelper for six mouse callbacks, each
	/// carrying one short; a null delegate makes the callback a no-op.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _DXMMWaterEvents_SinkHelper : _DXMMWaterEvents
	{
		public _DXMMWaterEvents_OnLMouseDownEventHandler m_OnLMouseDownDelegate;

		public _DXMMWaterEvents_OnLMouseUpEventHandler m_OnLMouseUpDelegate;

		public _DXMMWaterEvents_OnLMouseMoveEventHandler m_OnLMouseMoveDelegate;

		public _DXMMWaterEvents_OnRMouseDownEventHandler m_OnRMouseDownDelegate;

		public _DXMMWaterEvents_OnRMouseMoveEventHandler m_OnRMouseMoveDelegate;

		public _DXMMWaterEvents_OnRMouseUpEventHandler m_OnRMouseUpDelegate;

		/// <summary>
		/// Holds the Advise cookie for this sink and is 0 until it is assigned.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Each mouse callback passes x to its delegate unchanged and does no range checking.
		/// </summary>
		public void OnLMouseDown(short x)
		{
			if (this.m_OnLMouseDownDelegate != null)
			{
				this.m_OnLMouseDownDelegate(x);
			}
		}

		public void OnLMouseUp(short x)
		{
			if (this.m_OnLMouseUpDelegate != null)
			{
				this.m_OnLMouseUpDelegate(x);
			}
		}

		public void OnLMouseMove(short x)
		{
			if (this.m_OnLMouseMoveDelegate != null)
			{
				this.m_OnLMouseMoveDelegate(x);
			}
		}

		public void OnRMouseDown(short x)
		{
			if (this.m_OnRMouseDownDelegate != null)
			{
				this.m_OnRMouseDownDelegate(x);
			}
		}

		public void OnRMouseMove(short x)
		{
			if (this.m_OnRMouseMoveDelegate != null)
			{
				this.m_OnRMouseMoveDelegate(x);
			}
		}

		public void OnRMouseUp(short x)
		{
			if (this.m_OnRMouseUpDelegate != null)
			{
				this.m_OnRMouseUpDelegate(x);
			}
		}

		/// <summary>
		/// All six slots start null and the cookie starts at 0; only code in this assembly can
		/// construct a sink.
		/// </summary>
		internal _DXMMWaterEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_OnLMouseDownDelegate = null;
			this.m_OnLMouseUpDelegate = null;
			this.m_OnLMouseMoveDelegate = null;
			this.m_OnRMouseDownDelegate = null;
			this.m_OnRMouseMoveDelegate = null;
			this.m_OnRMouseUpDelegate = null;
		}
	}
	#endregion
}
