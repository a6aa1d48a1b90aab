/*
 * Routes six COM mouse events (left and right button down, up and move) from an event source into
 * .NET handlers. The object given to the constructor is kept as an IConnectionPointContainer; the
 * first add calls Init, which finds the connection point and starts an empty list of
 * _DXMMWaterEvents_SinkHelper instances. Every add advises a new sink that carries just one
 * handler and keeps its cookie, and every remove unadvises one matching sink. When the last sink
 * goes, the connection point is released and both fields are nulled, so the next add runs Init
 * again.
 */
namespace XMMTLib
{
  using System;
  using System.Collections;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.ComTypes;

  /// <summary>
  /// Provider class for _DXMMWaterEvents_Event.
  /// </summary>
  internal sealed partial class _DXMMWaterEvents_EventProvider : _DXMMWaterEvents_Event, IDisposable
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
      // The GUID names the event interface whose connection point FindConnectionPoint returns.
      Guid guid = new Guid(0x7fe82f53, 0x2389, 0x4078, 0xa4, 0xdf, 0xda, 0x9e, 0x85, 0x33, 0x93, 0xbe);
      this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out iConnectionPoint);
      this.m_ConnectionPoint = (IConnectionPoint) iConnectionPoint;
      // Init replaces the sink list, which is safe only because callers invoke it while no
      // connection point is held and the old list has been nulled.
      this.m_aEventSinkHelpers = new ArrayList();
      return;
    }

    /// <summary>
    /// event add_OnLMouseDown
    /// </summary>
    public void add_OnLMouseDown(_DXMMWaterEvents_OnLMouseDownEventHandler value)
    {
      // The lock keeps concurrent adds from both seeing a null connection point and running Init
      // twice, which would discard the first list.
      lock (this)
      {
        // True on first use and after the final remove; Init then fetches the connection point
        // again.
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        // Advise runs before the handler is stored, and if it throws, the sink is never listed. A
        // callback arriving in between finds the delegate field null and is ignored.
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        // The cookie is what Unadvise needs later, so each sink keeps its own.
        eventSink.m_dwCookie = cookie;
        eventSink.m_OnLMouseDownDelegate = value;
        // Sinks are appended in add order, and removes search from the front, so the oldest equal
        // registration is removed first.
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseDown
    /// </summary>
    public void remove_OnLMouseDown(_DXMMWaterEvents_OnLMouseDownEventHandler value)
    {
      int i;
      lock (this)
      {
        // Nothing has been added, or everything was removed; the call returns without effect.
        if (this.m_aEventSinkHelpers != null)
        {
          // Captured before removal, so a value of 1 below means the list is now empty. Example:
          // sinks [A, B], removing A sees 2 and keeps the connection for B; then removing B sees 1
          // and releases it.
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Compares only the left-button down field, so sinks for other events never match.
            // Delegate.Equals requires the same target and method.
            if ((eventSink.m_OnLMouseDownDelegate != null) && ((Delegate) eventSink.m_OnLMouseDownDelegate).Equals((Delegate) value))
            {
              // The list is changed mid-loop, so break must follow; continuing would index past
              // the shortened list.
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              if (num_sinks == 1)
              {
                // Releases the runtime callable wrapper for the connection point once no sink uses
                // it.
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
    public void add_OnLMouseUp(_DXMMWaterEvents_OnLMouseUpEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Each sink serves one event; here only the left button up delegate is set.
        eventSink.m_OnLMouseUpDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseUp
    /// </summary>
    public void remove_OnLMouseUp(_DXMMWaterEvents_OnLMouseUpEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Same match rule as remove_OnLMouseDown, keyed on the left button up field.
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
    public void add_OnLMouseMove(_DXMMWaterEvents_OnLMouseMoveEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Stores only the left-button move handler; callbacks for other events reach this sink but
        // find null fields.
        eventSink.m_OnLMouseMoveDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnLMouseMove
    /// </summary>
    public void remove_OnLMouseMove(_DXMMWaterEvents_OnLMouseMoveEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // One call unadvises at most one sink, even if the handler was added several times.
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
    public void add_OnRMouseDown(_DXMMWaterEvents_OnRMouseDownEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Right-button adders keep the same order: Init if needed, advise, store cookie, set
        // delegate, append.
        eventSink.m_OnRMouseDownDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseDown
    /// </summary>
    public void remove_OnRMouseDown(_DXMMWaterEvents_OnRMouseDownEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Skips sinks registered for other events, whose m_OnRMouseDownDelegate is null.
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
    /// event add_OnRMouseMove
    /// </summary>
    public void add_OnRMouseMove(_DXMMWaterEvents_OnRMouseMoveEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Sets only the right-button move delegate on the new sink.
        eventSink.m_OnRMouseMoveDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseMove
    /// </summary>
    public void remove_OnRMouseMove(_DXMMWaterEvents_OnRMouseMoveEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // Only the first equal right-button move handler is removed per call.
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
    /// event add_OnRMouseUp
    /// </summary>
    public void add_OnRMouseUp(_DXMMWaterEvents_OnRMouseUpEventHandler value)
    {
      lock (this)
      {
        if (this.m_ConnectionPoint == null)
        {
          this.Init();
        }
        _DXMMWaterEvents_SinkHelper eventSink = new _DXMMWaterEvents_SinkHelper();
        int cookie = 0;
        this.m_ConnectionPoint.Advise(eventSink, out cookie);
        eventSink.m_dwCookie = cookie;
        // Sets only the right button up delegate on the new sink.
        eventSink.m_OnRMouseUpDelegate = value;
        this.m_aEventSinkHelpers.Add(eventSink);
      }
    }

    /// <summary>
    /// Event remove_Event_OnRMouseUp
    /// </summary>
    public void remove_OnRMouseUp(_DXMMWaterEvents_OnRMouseUpEventHandler value)
    {
      int i;
      lock (this)
      {
        if (this.m_aEventSinkHelpers != null)
        {
          int num_sinks = this.m_aEventSinkHelpers.Count;
          for (i = 0; i < num_sinks; i++)
          {
            _DXMMWaterEvents_SinkHelper eventSink = (_DXMMWaterEvents_SinkHelper) this.m_aEventSinkHelpers[i];
            // If this sink was the only one left, the shared connection point is released below,
            // whatever event the other adders served.
            if ((eventSink.m_OnRMouseUpDelegate != null) && ((Delegate) eventSink.m_OnRMouseUpDelegate).Equals((Delegate) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(i);
              this.m_ConnectionPoint.Unadvise(eventSink.m_dwCookie);
              // Unadvise runs before the release so the COM source drops the sink while the
              // connection point reference is still valid.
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
    public _DXMMWaterEvents_EventProvider(object objOwner)
    {
      // Throws InvalidCastException when objOwner isn't an IConnectionPointContainer; the
      // connection point isn't looked up until the first add.
      this.m_ConnectionPointContainer = (IConnectionPointContainer) objOwner;
    }

    /// <summary>
    /// Implementation of IDisposable.Dispose
    /// </summary>
    public void Dispose()
    {
      // Only suppresses finalization; sinks stay advised until removed, and the connection point
      // is released only by the last remove.
      GC.SuppressFinalize(this);
    }
  }
}
