/*
 * Connects .NET event handlers to a COM object's outgoing events through one connection point. The
 * constructor stores the object's IConnectionPointContainer. The first add call runs Init, which
 * looks up the connection point for a fixed interface ID and creates the helper list. Each add
 * then advises a new sink helper, stores the returned cookie and the handler in the helper, and
 * appends it. Each remove takes out the first helper whose field for that event equals the
 * handler, unadvises its cookie, and when the list empties releases the connection point so the
 * next add starts over. All adds and removes share the three fields and a lock on the instance.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Collections;
namespace XMMTLib { 
	    /// <summary>
    /// _DXMMREvents_EventProvider
    /// </summary>
    [ComVisible(false)]
    [EditorBrowsable(EditorBrowsableState.Advanced )]
   internal sealed partial class  _DXMMREvents_EventProvider :_DXMMREvents_Event ,IDisposable
    {
        /// <summary>
        /// Set by the constructor and kept for the object's lifetime. Init queries it again each
        /// time the connection point has been released, so it must stay usable for as long as
        /// handlers can be added.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one _DXMMREvents_SinkHelper per advised sink, in add order, for all events
        /// together. It is null before the first add and again after the last sink is removed,
        /// which is why each remove method tests it for null before scanning.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until the first add and again after the last remove. The add methods treat null as
        /// the signal to run Init, so this field and the helper list are created and cleared
        /// together.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the connection point for the single event interface this provider serves and
        /// starts an empty helper list. Callers hold the lock and call it only while the connection
        /// point is null, so it does not replace a list that still holds advised sinks.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP =null;
            // This interface ID is passed to FindConnectionPoint and chooses which outgoing
            // interface of the container's object the sinks are advised on. It has to match the
            // interface the sink helper implements.
            Guid tmp = new Guid(new byte[] { 197     , 118     , 122     , 82     , 45     , 60     , 104     , 77     , 153     , 236     , 180     , 210     , 245      , 60     , 174     , 116      });
            // If the container has no connection point for this ID, the call throws.
            // m_ConnectionPoint then stays null and the list is unchanged, so the add that
            // triggered Init fails without advising anything.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = pCP;
            // A fresh list is made on each Init. After the last removal the old list was set to
            // null, so this is the only place it is created again.
            m_aEventSinkHelpers = new ArrayList();
        }

        
        
        
        /// <summary>
        /// Subscribes one handler. It makes sure the connection point exists, advises a new sink
        /// helper on it and records the helper. Each call advises a separate sink, so adding the
        /// same handler twice gives two sinks, two cookies and two calls per event.
        /// </summary>
        public void add_OnConnected(_DXMMREvents_OnConnectedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                // The ref lockTaken form sets the flag only once the lock is held, so finally
                // exits the monitor only if it was entered. Every add and remove locks this same
                // instance, so they run one at a time across all events.
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                // True on the first subscription, and true again after the last sink was removed,
                // because remove sets the connection point to null at that point.
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Advise hands the helper to the COM source and returns a cookie for this one
                // connection. If Advise throws, the helper is never added to the list, and the
                // lock is still released by finally.
                m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is kept on the helper because it is the only value remove can pass to
                // Unadvise to end this particular connection.
                helper.m_dwCookie = cookie;
                // Only this delegate field is set, and the helper's other event fields stay null.
                // The remove methods rely on this to tell which event a helper serves.
                helper.m_OnConnectedDelegate = handler;
                // The helper is appended last, so the list only ever holds helpers whose Advise
                // succeeded.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Unsubscribes one handler. It scans the helpers in add order, and for the first whose
        /// OnConnected delegate equals the handler it drops that helper and unadvises its cookie.
        /// If nothing matches, or nothing was ever added, it returns without changing anything.
        /// </summary>
        public void remove_OnConnected(_DXMMREvents_OnConnectedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // The list is null when no sink is advised, either before any add or after the
                // last removal, so removal does nothing in that state.
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is read before any removal. The len == 1 test below uses it to
                    // detect that the helper being removed was the only one left.
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        // Helpers for other events have this field null and are skipped. Equals
                        // compares the delegate's target and method, so a separately built
                        // delegate for the same method also matches. A null handler never matches.
                        if (helper.m_OnConnectedDelegate != null && helper.m_OnConnectedDelegate.Equals(handler)==true )
                        {
                            // The helper leaves the list before Unadvise runs. If Unadvise throws,
                            // the helper is already out of the list, and finally still releases
                            // the lock.
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: with one helper, len is 1, the list is empty after
                            // RemoveAt, and the connection point is released. With len 3 this
                            // block is skipped, and the connection point stays for the other two
                            // sinks.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                // Setting both fields to null returns the provider to its starting
                                // state, so the next add runs Init again and gets a new connection
                                // point and list.
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // The loop stops at the first match, so each call removes one
                            // subscription and never reads past the shortened list. With
                            // duplicates, each further remove call takes out one more.
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnCharRcvd handler by the same steps as add_OnConnected; only the helper field
        /// it writes is different. All events share one connection point and one helper list, so
        /// the first add of any event triggers Init.
        /// </summary>
        public void add_OnCharRcvd(_DXMMREvents_OnCharRcvdEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Each connection gets its own cookie, so two helpers advised with the same
                // handler can still be removed one at a time.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCharRcvdDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnCharRcvd subscription. Example: the list is [A from add_OnConnected, B
        /// from add_OnCharRcvd] and B's handler is removed. len is 2, A at index 0 is skipped
        /// because its OnCharRcvd field is null, B at index 1 is removed and its cookie unadvised,
        /// and the connection point is kept because len was not 1.
        /// </summary>
        public void remove_OnCharRcvd(_DXMMREvents_OnCharRcvdEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnCharRcvdDelegate != null && helper.m_OnCharRcvdDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Removing the last OnCharRcvd handler does not release the connection
                            // point while helpers for other events remain. Only the removal that
                            // empties the whole list does.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnPttEvent handler. It runs under the same instance lock as every other add and
        /// remove, so concurrent subscriptions to different events cannot interleave their Init,
        /// Advise and list updates.
        /// </summary>
        public void add_OnPttEvent(_DXMMREvents_OnPttEventEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // An exception from Advise reaches the caller after finally releases the lock. A
                // connection point that Init obtained just before stays in place for later adds.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnPttEventDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes the first OnPttEvent helper whose delegate equals the handler. A handler that
        /// was never added, or was already removed, leaves the list and the connection point
        /// untouched.
        /// </summary>
        public void remove_OnPttEvent(_DXMMREvents_OnPttEventEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        // The null check comes first because only helpers created by
                        // add_OnPttEvent have this field set.
                        if (helper.m_OnPttEventDelegate != null && helper.m_OnPttEventDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnDisconnected handler. Only the new helper's OnDisconnected field is set, so
        /// remove_OnDisconnected is the only method that can find and unadvise it.
        /// </summary>
        public void add_OnDisconnected(_DXMMREvents_OnDisconnectedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // The connection point used here is the same object for every event. One
                // FindConnectionPoint call in Init serves every add method.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnDisconnectedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnDisconnected subscription. The scan is linear over helpers for all events,
        /// so its cost grows with the total number of subscriptions, not just the OnDisconnected
        /// ones.
        /// </summary>
        public void remove_OnDisconnected(_DXMMREvents_OnDisconnectedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnDisconnectedDelegate != null && helper.m_OnDisconnectedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // This can only be true when the matched helper was the sole entry: a
                            // match means the list had at least one element, and len is the count
                            // before removal.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnNotifyNMMR handler. Helpers are appended, so the list keeps subscription
        /// order, and that order decides which duplicate a later remove takes out first.
        /// </summary>
        public void add_OnNotifyNMMR(_DXMMREvents_OnNotifyNMMREventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // The helper object itself is passed as the sink. Events from the source reach the
                // handler through the delegate field written two lines below.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnNotifyNMMRDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnNotifyNMMR subscription. If the same handler was added twice, the earlier
        /// helper in the list is removed and unadvised, and the later one keeps receiving events.
        /// </summary>
        public void remove_OnNotifyNMMR(_DXMMREvents_OnNotifyNMMREventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        // Delegate Equals compares target and method, so unsubscribing with a new
                        // delegate instance for the same method on the same object works the same
                        // as using the original instance.
                        if (helper.m_OnNotifyNMMRDelegate != null && helper.m_OnNotifyNMMRDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnNotchChanged handler. If every earlier subscription has been removed, Init
        /// runs again here and the container is asked for the connection point anew.
        /// </summary>
        public void add_OnNotchChanged(_DXMMREvents_OnNotchChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnNotchChangedDelegate = handler;
                // The list entry keeps the helper reachable from managed code, so the matching
                // remove can later find its cookie.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnNotchChanged subscription. The work sits inside try/finally, so the
        /// monitor is released even if Unadvise or ReleaseComObject throws.
        /// </summary>
        public void remove_OnNotchChanged(_DXMMREvents_OnNotchChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnNotchChangedDelegate != null && helper.m_OnNotchChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            // Unadvise with the stored cookie ends only this helper's connection.
                            // Sinks for this event or any other event stay advised.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnViewChanged handler. It does not check for an equal handler already in the
        /// list, so subscribing twice delivers each event twice until two removes are done.
        /// </summary>
        public void add_OnViewChanged(_DXMMREvents_OnViewChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnViewChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnViewChanged subscription. Example: the list is [X, Y, Z] and Y holds the
        /// handler. len is 3, X is skipped, Y is removed at index 1 and unadvised, Z shifts to
        /// index 1, the loop breaks, and the connection point is kept.
        /// </summary>
        public void remove_OnViewChanged(_DXMMREvents_OnViewChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnViewChangedDelegate != null && helper.m_OnViewChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Skipped unless the list held exactly one helper before this removal.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnSwitchChanged handler. The connection point calls back on the interface chosen
        /// in Init, and the helper advised here is the object that receives those calls.
        /// </summary>
        public void add_OnSwitchChanged(_DXMMREvents_OnSwitchChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnSwitchChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnSwitchChanged subscription. Init sets both fields and the block below
        /// clears them together, so while the list is non-null the connection point it was built
        /// with is still held.
        /// </summary>
        public void remove_OnSwitchChanged(_DXMMREvents_OnSwitchChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnSwitchChangedDelegate != null && helper.m_OnSwitchChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Once this is null, the null test at the top of every remove
                                // method makes further removals do nothing until an add runs Init.
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnFreqChanged handler. The helper stays in the list, and the sink stays advised,
        /// until the matching remove runs; Dispose does not undo it.
        /// </summary>
        public void add_OnFreqChanged(_DXMMREvents_OnFreqChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnFreqChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnFreqChanged subscription, keeping the same order as the other remove
        /// methods: remove from the list, then Unadvise, then release the connection point only if
        /// the list is now empty.
        /// </summary>
        public void remove_OnFreqChanged(_DXMMREvents_OnFreqChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnFreqChangedDelegate != null && helper.m_OnFreqChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // ReleaseComObject drops this provider's runtime callable wrapper
                            // reference to the connection point. m_ConnectionPointContainer is
                            // kept, so Init can query it again later.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnBaudChanged handler. Init runs at most once per empty-to-nonempty transition
        /// of the list, and only the add that finds the connection point null triggers it.
        /// </summary>
        public void add_OnBaudChanged(_DXMMREvents_OnBaudChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Advise is called while the lock is held, so no remove can unadvise or release
                // the connection point between Init and this call.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnBaudChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnBaudChanged subscription. Helpers whose OnBaudChanged field is null, such
        /// as those advised for other events, are skipped by the null test before Equals is called.
        /// </summary>
        public void remove_OnBaudChanged(_DXMMREvents_OnBaudChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnBaudChangedDelegate != null && helper.m_OnBaudChangedDelegate.Equals(handler)==true )
                        {
                            // The index is valid here because RemoveAt happens at most once per
                            // call and the loop breaks right after it.
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnNotifyFFT handler. The list grows by one entry per call whatever the event,
        /// and nothing in this provider bounds its size.
        /// </summary>
        public void add_OnNotifyFFT(_DXMMREvents_OnNotifyFFTEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // If the source refuses the connection, the exception leaves the helper out of the
                // list, so the list and the set of advised sinks stay in step.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnNotifyFFTDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnNotifyFFT subscription. Calling it with a handler that was added only for
        /// another event finds no match, because each helper is tested only on its OnNotifyFFT
        /// field.
        /// </summary>
        public void remove_OnNotifyFFT(_DXMMREvents_OnNotifyFFTEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnNotifyFFTDelegate != null && helper.m_OnNotifyFFTDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: after one add for OnConnected and one for OnNotifyFFT,
                            // removing the OnNotifyFFT handler sees len 2 and keeps the connection
                            // point. Removing the OnConnected handler next sees len 1 and releases
                            // it.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnNotifyXY handler by the shared steps: lock, Init if needed, new helper,
        /// Advise, store the cookie and handler, append, unlock.
        /// </summary>
        public void add_OnNotifyXY(_DXMMREvents_OnNotifyXYEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // The out cookie overwrites the 0 assigned just before, and that value is what the
                // matching remove later passes to Unadvise.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnNotifyXYDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnNotifyXY subscription. Only one helper is removed per call even when
        /// several carry an equal delegate.
        /// </summary>
        public void remove_OnNotifyXY(_DXMMREvents_OnNotifyXYEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnNotifyXYDelegate != null && helper.m_OnNotifyXYDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // len was captured before RemoveAt, so a value of 1 means the list is
                            // empty now.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnRadioFreqChanged handler. The helper carries one delegate, so a class handling
        /// several events needs one add call, and one advised sink, per event.
        /// </summary>
        public void add_OnRadioFreqChanged(_DXMMREvents_OnRadioFreqChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Each Advise adds a new connection on the same connection point rather than
                // reusing an existing sink.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnRadioFreqChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnRadioFreqChanged subscription. It reads the helper list under the lock, so
        /// an add on another thread cannot append to it during the scan.
        /// </summary>
        public void remove_OnRadioFreqChanged(_DXMMREvents_OnRadioFreqChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnRadioFreqChangedDelegate != null && helper.m_OnRadioFreqChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Releasing here, while the lock is held, stops a concurrent add from
                            // advising on a connection point that is being released.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnRadioNameChanged handler. The list is guaranteed to exist at the Add call
        /// because Init creates it whenever the connection point was null.
        /// </summary>
        public void add_OnRadioNameChanged(_DXMMREvents_OnRadioNameChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // The connection point's Advise is what makes the helper receive events. Adding to
                // the list alone would not subscribe anything.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnRadioNameChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnRadioNameChanged subscription. Only the first helper whose field equals
        /// the handler is touched, and the others keep their connections.
        /// </summary>
        public void remove_OnRadioNameChanged(_DXMMREvents_OnRadioNameChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnRadioNameChangedDelegate != null && helper.m_OnRadioNameChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Reached only when the sole remaining helper is removed, whatever
                            // event that helper served.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnComNameChanged handler. Any exception from Init or Advise reaches the caller,
        /// with the lock released by finally.
        /// </summary>
        public void add_OnComNameChanged(_DXMMREvents_OnComNameChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // The cookie is tied to this connection point instance. After a release and a new
                // Init, older cookies no longer matter because their helpers have all been
                // removed.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnComNameChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnComNameChanged subscription. It follows the same remove-from-list,
        /// Unadvise, conditional-release order as every other remove method.
        /// </summary>
        public void remove_OnComNameChanged(_DXMMREvents_OnComNameChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnComNameChangedDelegate != null && helper.m_OnComNameChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // When this is false, the connection point and the remaining helpers
                            // are left exactly as they were, apart from the one helper removed.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnFigChanged handler. After the call the handler is stored only in the helper
        /// and the list; the provider keeps no separate field per event.
        /// </summary>
        public void add_OnFigChanged(_DXMMREvents_OnFigChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Advise receives the helper before its delegate field is set, and the lock keeps
                // other add and remove calls out until the helper is appended.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnFigChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnFigChanged subscription. It compares against m_OnFigChangedDelegate only,
        /// so an OnFigChanged handler is never matched against helpers for other events.
        /// </summary>
        public void remove_OnFigChanged(_DXMMREvents_OnFigChangedEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnFigChangedDelegate != null && helper.m_OnFigChangedDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // This checks the list size before removal and ignores which events
                            // the remaining helpers serve.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 

        
        
        
        /// <summary>
        /// Adds an OnTranslateMessage handler. The same instance lock and shared list are used as
        /// for every other event, so the order of adds across events is the order of helpers in the
        /// list.
        /// </summary>
        public void add_OnTranslateMessage(_DXMMREvents_OnTranslateMessageEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int cookie; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken); 
                if (m_ConnectionPoint == null)
                    Init();

                helper = new _DXMMREvents_SinkHelper();
                cookie = 0;

                // Advise is the step that can fail with a COM error here; every step after it only
                // writes managed state.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnTranslateMessageDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            } 
        }


        /// <summary>
        /// Removes one OnTranslateMessage subscription. Like the other remove methods, it never
        /// calls Init and never creates the list, so removing before any add does nothing.
        /// </summary>
        public void remove_OnTranslateMessage(_DXMMREvents_OnTranslateMessageEventHandler  handler)
        {
            _DXMMREvents_SinkHelper helper;
            int len,Index; 
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    len = this.m_aEventSinkHelpers.Count;


                    for (Index = 0; Index < len; Index++)
                    {
                        helper = (_DXMMREvents_SinkHelper)this.m_aEventSinkHelpers[Index]; 
                        if (helper.m_OnTranslateMessageDelegate != null && helper.m_OnTranslateMessageDelegate.Equals(handler)==true )
                        {
                            this.m_aEventSinkHelpers.RemoveAt(Index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: after a single add_OnTranslateMessage, removing that
                            // handler sees len 1, releases the connection point and sets the list
                            // to null. The next add of any event runs Init again.
                            if (len == 1)
                            {
                                // Since the arraylist is empty release the connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }   
                    }
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }  
        } 
        
        
        
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="pConnectionPointContainer">Connection Point Container containing the IDispatch based connection point</param>
        public _DXMMREvents_EventProvider(Object pConnectionPointContainer)
        {
            // The cast queries the argument for IConnectionPointContainer and throws
            // InvalidCastException if it does not implement it. A null argument passes the cast
            // and fails only when the first add calls Init. No connection point is looked up here.
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pConnectionPointContainer;
        }
        #region IDisposable Members

        /// <summary>
        /// Only suppresses finalization. It does not unadvise any sink, release the connection
        /// point or clear the helper list, so handlers stay subscribed until each is taken out
        /// through its remove method.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
