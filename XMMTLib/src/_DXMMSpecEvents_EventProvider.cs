/*
 * Bridges COM connection-point calls on _DXMMSpecEvents to .NET delegates. Each subscription
 * builds its own _DXMMSpecEvents_SinkHelper, advises it on the source's connection point, and
 * keeps it, together with its cookie, in one shared list. The source then calls every advised
 * sink, and each sink forwards only to the single delegate it holds. Removing a handler unadvises
 * its sink, and removing the last sink of any kind releases the connection point, so the next
 * subscription looks it up again; every add and remove runs under a lock on the provider.
 */
namespace XMMTLib
{
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// A sink has one delegate field per event, but each provider add_ method sets only one of
    /// them. A sink therefore forwards only the event it was made for and drops calls for the other
    /// five.
    /// </summary>
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public sealed class _DXMMSpecEvents_SinkHelper : _DXMMSpecEvents
    {
        
        /// <summary>
        /// The delegate fields are public so the provider can set and compare them. A null field
        /// means the matching call is ignored.
        /// </summary>
        public _DXMMSpecEvents_OnLMouseDownEventHandler m_OnLMouseDownDelegate;
        
        public _DXMMSpecEvents_OnLMouseMoveEventHandler m_OnLMouseMoveDelegate;
        
        public _DXMMSpecEvents_OnLMouseUpEventHandler m_OnLMouseUpDelegate;
        
        public _DXMMSpecEvents_OnRMouseDownEventHandler m_OnRMouseDownDelegate;
        
        public _DXMMSpecEvents_OnRMouseUpEventHandler m_OnRMouseUpDelegate;
        
        public _DXMMSpecEvents_OnRMouseMoveEventHandler m_OnRMouseMoveDelegate;
        
        /// <summary>
        /// Holds the value Advise returned for this sink. Unadvise needs it to end exactly this
        /// sink's connection.
        /// </summary>
        public int m_dwCookie;
        
        public void OnLMouseDown(short a)
        {
            // The null check is needed because a sink made for a different event leaves this
            // delegate unset. The short argument is passed on unchanged.
            if ((this.m_OnLMouseDownDelegate != null))
            {
                this.m_OnLMouseDownDelegate(a);
            }
        }
        
        public void OnLMouseMove(short a)
        {
            if ((this.m_OnLMouseMoveDelegate != null))
            {
                this.m_OnLMouseMoveDelegate(a);
            }
        }
        
        public void OnLMouseUp(short a)
        {
            if ((this.m_OnLMouseUpDelegate != null))
            {
                this.m_OnLMouseUpDelegate(a);
            }
        }
        
        public void OnRMouseDown(short a)
        {
            if ((this.m_OnRMouseDownDelegate != null))
            {
                this.m_OnRMouseDownDelegate(a);
            }
        }
        
        public void OnRMouseUp(short a)
        {
            if ((this.m_OnRMouseUpDelegate != null))
            {
                this.m_OnRMouseUpDelegate(a);
            }
        }
        
        public void OnRMouseMove(short a)
        {
            if ((this.m_OnRMouseMoveDelegate != null))
            {
                this.m_OnRMouseMoveDelegate(a);
            }
        }
        
        /// <summary>
        /// The internal constructor restricts creation to this assembly. A sink starts with cookie
        /// 0 and no delegates, and the provider fills in both after Advise.
        /// </summary>
        internal _DXMMSpecEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnLMouseDownDelegate = null;
            this.m_OnLMouseMoveDelegate = null;
            this.m_OnLMouseUpDelegate = null;
            this.m_OnRMouseDownDelegate = null;
            this.m_OnRMouseUpDelegate = null;
            this.m_OnRMouseMoveDelegate = null;
        }
    }
    
    
    internal sealed partial class _DXMMSpecEvents_EventProvider : _DXMMSpecEvents_Event, IDisposable
    {
        
        /// <summary>
        /// Cast from the object given to the constructor. Init uses it for every connection-point
        /// lookup, including lookups after a release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Sinks currently advised, for all six event kinds together. It is null before the first
        /// add and again after the last remove, and the remove_ methods test for that null.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// A null value means the connection point was not yet found or was already released. The
        /// add_ methods test for this to decide whether to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the interface id in tmp1 and starts an empty sink
        /// list; callers run it inside the lock. If FindConnectionPoint throws, m_ConnectionPoint
        /// stays null, so the next add_ call tries the lookup again.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp0 = null;;
            // These 16 bytes form the interface id passed to FindConnectionPoint. Changing any
            // byte asks the container for a different connection point.
            Guid tmp1 = new Guid(new byte[] {
                        245,
                        8,
                        229,
                        122,
                        98,
                        14,
                        30,
                        73,
                        176,
                        35,
                        33,
                        76,
                        27,
                        0,
                        101,
                        224});;
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp1, out tmp0);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tmp0));
            // Init only runs while m_ConnectionPoint is null, and the only path that nulls it also
            // nulls the list. Replacing the list here therefore never drops an advised sink.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes a handler: under the lock it finds the connection point on first use, advises
        /// a new sink, then records the cookie and handler and keeps the sink. Every call makes its
        /// own connection, so adding the same handler twice gives two sinks and two calls per
        /// event.
        /// </summary>
        public void add_OnLMouseDown(_DXMMSpecEvents_OnLMouseDownEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            // lock(this) serializes every add_ and remove_ on this provider, because all of them
            // read and change the same connection point and list.
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                // If Advise throws, the sink never reaches the list, so there is nothing to undo.
                // The delegate is set only after Advise returns, so an event that arrives during
                // Advise finds a null field and is dropped.
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnLMouseDownDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Unsubscribes the first sink whose m_OnLMouseDownDelegate equals a by Delegate.Equals,
        /// leaving any later duplicates in place. Removing a handler that was never added, or
        /// calling this before any add, changes nothing.
        /// </summary>
        public void remove_OnLMouseDown(_DXMMSpecEvents_OnLMouseDownEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    // tmp0 is the list count before any removal and includes sinks of every event
                    // kind. It bounds the scan and also decides below whether this was the last
                    // sink.
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnLMouseDownDelegate != null) 
                                        && (tmp2.m_OnLMouseDownDelegate.Equals(a) != false)))
                            {
                                // The sink leaves the list before Unadvise, so it is already gone
                                // if Unadvise throws. The loop breaks straight after a removal, so
                                // the shifted indices are never read.
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                // Worked case: with one LMouseDown sink and one RMouseUp sink in
                                // the list, tmp0 is 2. Removing either one stops here and keeps
                                // the connection point, and the later removal sees tmp0 of 1 and
                                // falls through.
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                // Releasing the wrapper and nulling both fields returns the
                                // provider to its initial state, so the next add_ call runs Init
                                // again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Follows the same steps as add_OnLMouseDown, but stores the handler in
        /// m_OnLMouseMoveDelegate, so this sink forwards only OnLMouseMove calls.
        /// </summary>
        public void add_OnLMouseMove(_DXMMSpecEvents_OnLMouseMoveEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnLMouseMoveDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Scans the same way as remove_OnLMouseDown but matches on m_OnLMouseMoveDelegate. Sinks
        /// made for other events are passed over because this field is null in them.
        /// </summary>
        public void remove_OnLMouseMove(_DXMMSpecEvents_OnLMouseMoveEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnLMouseMoveDelegate != null) 
                                        && (tmp2.m_OnLMouseMoveDelegate.Equals(a) != false)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                // Because tmp0 counts sinks of all kinds, removing a move handler
                                // keeps the connection point while any other sink remains.
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Follows the add_OnLMouseDown steps, storing the handler in m_OnLMouseUpDelegate only.
        /// </summary>
        public void add_OnLMouseUp(_DXMMSpecEvents_OnLMouseUpEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnLMouseUpDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Matches on m_OnLMouseUpDelegate and removes at most one sink per call.
        /// </summary>
        public void remove_OnLMouseUp(_DXMMSpecEvents_OnLMouseUpEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnLMouseUpDelegate != null) 
                                        && (tmp2.m_OnLMouseUpDelegate.Equals(a) != false)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Follows the add_OnLMouseDown steps for the right-button down event, storing the handler
        /// in m_OnRMouseDownDelegate.
        /// </summary>
        public void add_OnRMouseDown(_DXMMSpecEvents_OnRMouseDownEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnRMouseDownDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Matches on m_OnRMouseDownDelegate. With three sinks of mixed kinds, tmp0 is 3, so a
        /// match only unadvises that sink and breaks.
        /// </summary>
        public void remove_OnRMouseDown(_DXMMSpecEvents_OnRMouseDownEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnRMouseDownDelegate != null) 
                                        && (tmp2.m_OnRMouseDownDelegate.Equals(a) != false)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Follows the add_OnLMouseDown steps, storing the handler in m_OnRMouseUpDelegate.
        /// </summary>
        public void add_OnRMouseUp(_DXMMSpecEvents_OnRMouseUpEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnRMouseUpDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Matches on m_OnRMouseUpDelegate. A handler added twice needs two calls here to remove
        /// both of its sinks.
        /// </summary>
        public void remove_OnRMouseUp(_DXMMSpecEvents_OnRMouseUpEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnRMouseUpDelegate != null) 
                                        && (tmp2.m_OnRMouseUpDelegate.Equals(a) != false)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Follows the add_OnLMouseDown steps, storing the handler in m_OnRMouseMoveDelegate.
        /// </summary>
        public void add_OnRMouseMove(_DXMMSpecEvents_OnRMouseMoveEventHandler a)
        {
            _DXMMSpecEvents_SinkHelper tmp0 = default(_DXMMSpecEvents_SinkHelper);;
            object tmp1 = default(object);;
            int tmp2 = default(int);;
            lock (this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                tmp0 = new _DXMMSpecEvents_SinkHelper();
                tmp1 = ((object)(tmp0));
                tmp2 = 0;
                this.m_ConnectionPoint.Advise(((object)(tmp1)), out tmp2);
                tmp0.m_dwCookie = tmp2;
                tmp0.m_OnRMouseMoveDelegate = a;
                this.m_aEventSinkHelpers.Add(((object)(tmp0)));
            }
        }
        
        /// <summary>
        /// Matches on m_OnRMouseMoveDelegate and follows the same last-sink release rule as the
        /// other remove_ methods.
        /// </summary>
        public void remove_OnRMouseMove(_DXMMSpecEvents_OnRMouseMoveEventHandler a)
        {
            int tmp0 = default(int);;
            int tmp1 = default(int);;
            _DXMMSpecEvents_SinkHelper tmp2 = default(_DXMMSpecEvents_SinkHelper);;
            lock (this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    tmp0 = this.m_aEventSinkHelpers.Count;
                    tmp1 = 0;
                    if ((tmp1 < tmp0))
                    {
                        do 
                        {
                            tmp2 = ((_DXMMSpecEvents_SinkHelper)(this.m_aEventSinkHelpers[tmp1]));
                            if (((tmp2.m_OnRMouseMoveDelegate != null) 
                                        && (tmp2.m_OnRMouseMoveDelegate.Equals(a) != false)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(tmp1);
                                this.m_ConnectionPoint.Unadvise(tmp2.m_dwCookie);
                                if ((tmp0 > 1))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                // After this point the list is null, so any further remove_ call,
                                // of any kind, returns at its null check until an add_ runs Init.
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            tmp1 = (tmp1 + 1);
                        }
                        while ((tmp1 < tmp0));
                    }
                }
            }
        }
        
        /// <summary>
        /// Only stores the source object as a connection-point container, and no lookup happens
        /// until the first add_ call. The cast throws InvalidCastException if the object does not
        /// support IConnectionPointContainer.
        /// </summary>
        public _DXMMSpecEvents_EventProvider(object a)
        {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(a));
        }
        
        /// <summary>
        /// Dispose only suppresses finalization. It neither unadvises sinks nor releases the
        /// connection point; that happens only when a remove_ call takes the last sink.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
