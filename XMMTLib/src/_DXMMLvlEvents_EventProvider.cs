/*
 * Connects .NET handlers for six mouse events (left and right button down, up and move) to a COM
 * event source through its connection point. The constructor keeps the source object as an
 * IConnectionPointContainer, and the first add call runs Init to look up the connection point and
 * create an empty sink list. Each add creates one _DXMMLvlEvents_SinkHelper that holds only that
 * handler, advises it, and records its cookie, so every handler has its own COM connection. Each
 * remove unadvises the first sink whose field for that event equals the handler, and removing the
 * last sink releases the connection point.
 */
namespace XMMTLib
{
  using System;
  using System.Collections;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.ComTypes;

  /// <summary>
  /// Provider class for _DXMMLvlEvents_Event.
  /// </summary>
  internal sealed partial class _DXMMLvlEvents_EventProvider : _DXMMLvlEvents_Event, IDisposable
  {
    /// <summary>
    /// Storage for a connection point container.
    /// </summary>
    private IConnectionPointContainer m_ConnectionPointContainer;

    /// <summary>
    /// ArrayList of event sink helpers.
    /// </summary>
    private ArrayList m_aEventSinkHelpers;

    /// <summary>
    /// Interface pointer to the events connection point.
    /// </summary>
    private IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Method Init.
    /// </summary>
    private void Init()
    {
      IConnectionPoint iConnectionPoint = null;
      // The GUID selects which outgoing interface's connection point the sinks attach to.
      Guid guid = new Guid(0x8973d8d1, 0xd0b0, 0x4e4a, 0x88, 0xbc, 0x82, 0x7e, 0x38, 0x32, 0x45, 0x58);
      this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out iConnectionPoint);
      this.m_ConnectionPoint = (IConnectionPoint) iConnectionPoint;
      // A fresh list is made on every Init call, so Init runs only while m_ConnectionPoint is
      // null: before the first add, or after the last remove released the connection.
      this.m_aEventSinkHelpers = new ArrayList();
      return;
    }

    /// <summary>
    /// event add_OnLMouseDown
    /// </summary>
    public void add_OnLMouseDown(_DXMMLvlEvents_OnLMouseDownEventHandler value)
    {
      // Locking serializes adds and removes on this provider, so the null check, Init and list
      // changes of one call can't interleave with another's.
      lock (this)
      {
        // Null both before any subscription and after the last handler was removed; either way
        // Init queries the container again and starts an empty list.
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        // Advise hands the sink to the COM source and returns a cookie; if it throws, nothing is
        // added to the list. Until the delegate is set two lines down, a callback into this sink
        // finds its field null and does nothing.
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        // Unadvise accepts only this cookie, so the matching remove needs it stored on the sink.
        eventSink.m_dwCookie = cookie;
        eventSink.m_OnLMouseDownDelegate = value;
        // Adding the same handler twice makes two sinks with two cookies, so it runs twice per
        // event and needs two removes.
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseDown
    /// </summary>
    public void remove_OnLMouseDown(_DXMMLvlEvents_OnLMouseDownEventHandler value)
    {
      int i;
      lock (this)
      {
        // Null when nothing was ever added or the last sink was removed; the remove is then a
        // no-op.
        if (this.m_aEventSinkHelpers != null)
        {
          // Count is read before RemoveAt, so num_sinks == 1 below means the list just became
          // empty. Example: with only sink A, removing A sees 1 and releases the connection; with
          // A and B, removing B sees 2 and keeps it for A.
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Only this event's field is compared, so a handler registered for another mouse event
            // never matches here. Delegate.Equals matches the same target and method, and only the
            // first match is removed.
            if ((eventSink.m_OnLMouseDownDelegate != null) && ((Delegate) eventSink.m_OnLMouseDownDelegate).Equals((Delegate) value))
            {
              // Removing during the loop is harmless because break ends it right after.
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
              {
                // Releasing the wrapper and nulling both fields puts the provider back in its
                // unsubscribed state, so the next add goes through Init.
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

    /// <summary>
    /// event add_OnLMouseUp
    /// </summary>
    public void add_OnLMouseUp(_DXMMLvlEvents_OnLMouseUpEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Only this field is set; the sink's other five delegates stay null, so it reacts to left
        // button up alone.
        eventSink.m_OnLMouseUpDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseUp
    /// </summary>
    public void remove_OnLMouseUp(_DXMMLvlEvents_OnLMouseUpEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Matches on m_OnLMouseUpDelegate only, undoing one add_OnLMouseUp per call.
            if ((eventSink.m_OnLMouseUpDelegate != null) && ((Delegate) eventSink.m_OnLMouseUpDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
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

    /// <summary>
    /// event add_OnLMouseMove
    /// </summary>
    public void add_OnLMouseMove(_DXMMLvlEvents_OnLMouseMoveEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Each sink carries a single delegate; this one forwards only left-button move callbacks.
        eventSink.m_OnLMouseMoveDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseMove
    /// </summary>
    public void remove_OnLMouseMove(_DXMMLvlEvents_OnLMouseMoveEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Same search and teardown as remove_OnLMouseDown, keyed on the move delegate.
            if ((eventSink.m_OnLMouseMoveDelegate != null) && ((Delegate) eventSink.m_OnLMouseMoveDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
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

    /// <summary>
    /// event add_OnRMouseDown
    /// </summary>
    public void add_OnRMouseDown(_DXMMLvlEvents_OnRMouseDownEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // The right-button adders follow the same advise-then-assign order as the left-button
        // ones.
        eventSink.m_OnRMouseDownDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseDown
    /// </summary>
    public void remove_OnRMouseDown(_DXMMLvlEvents_OnRMouseDownEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // A sink whose m_OnRMouseDownDelegate is null belongs to another event and is skipped.
            if ((eventSink.m_OnRMouseDownDelegate != null) && ((Delegate) eventSink.m_OnRMouseDownDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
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

    /// <summary>
    /// event add_OnRMouseUp
    /// </summary>
    public void add_OnRMouseUp(_DXMMLvlEvents_OnRMouseUpEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Sets only the right button up delegate on this sink.
        eventSink.m_OnRMouseUpDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseUp
    /// </summary>
    public void remove_OnRMouseUp(_DXMMLvlEvents_OnRMouseUpEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // When this was the sole sink, the shared connection point is released below even
            // though it served all six events.
            if ((eventSink.m_OnRMouseUpDelegate != null) && ((Delegate) eventSink.m_OnRMouseUpDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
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

    /// <summary>
    /// event add_OnRMouseMove
    /// </summary>
    public void add_OnRMouseMove(_DXMMLvlEvents_OnRMouseMoveEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMLvlEvents_SinkHelper eventSink = new _DXMMLvlEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Sets only the right-button move delegate on this sink.
        eventSink.m_OnRMouseMoveDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseMove
    /// </summary>
    public void remove_OnRMouseMove(_DXMMLvlEvents_OnRMouseMoveEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMLvlEvents_SinkHelper eventSink = (_DXMMLvlEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // First equal right-button move handler wins; later duplicates stay advised.
            if ((eventSink.m_OnRMouseMoveDelegate != null) && ((Delegate) eventSink.m_OnRMouseMoveDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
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

    /// <summary>
    /// Constructor taking the connection point container.
    /// </summary>
    public _DXMMLvlEvents_EventProvider(object objOwner)
    {
      // The cast throws InvalidCastException if objOwner doesn't implement
      // IConnectionPointContainer; the connection point itself is looked up only at the first add.
      this.m_ConnectionPointContainer = (IConnectionPointContainer) objOwner;
    }

    /// <summary>
    /// Implementation of IDisposable.Dispose
    /// </summary>
    public void Dispose()
    {
      // Only suppresses finalization; advised sinks stay connected, and the connection point is
      // released only when the last handler is removed.
      GC.SuppressFinalize(this);
    }
  }
}
